''' <summary>
''' Translates one Access-style statement into SQL Server or SQL Server CE text. Every step is a
''' plain text replacement, so the order of steps in GetTranslatedStatement matters.
''' </summary>
Friend Class CAccesstoSQLTranslator
    Private Const STATEMENT_DELIMITER As String = ">>"


    '--------------------------------------------
    'MODULA:	CAccesstoSQLTranslator
    'FUNKE:	    GetTranslatedStatement
    'NAMEN:		Translates an access SQL statement to a SQL Server one.
    'opombe: 	This code has only been roughly tested , so may not be working 100%
    'UPDATE:    02/2009 - Does not change string delimiter/wrapper, just nests existing ones
    '           09/2009 - Bug fix on defaulting constraints ie dt_stamp define within field
    '          11/05/2010 - Bug fix on copytablefrom - changed blank statement to genuine
    '          04/11/2010 - Convert Now() to getdate() for auditing
    '          23/05/2011 - Convert insert statements to include identity insert and error handling

    'PARAMETRI:	AccessSQLStatement  AS STRING
    '           Receives a SQL statement compliant with Access SQL
    'VRNE:		-
    '--------------------------------------------
    '---------------------------------------------------------
    'Hierarchy:
    'GetTranslatedStatement +-ConvertAccessDateWrappersToSQL
    '                       +-ReplaceAccessFuncsWithSQLFuncs
    '---------------------------------------------------------
    Private Sub ConvertAccessDateWrappersToSQL(ByRef SQL As String)
        'Replace all instances of #XXX-XX-XX# with 'XXX-XX-XX'
        SQL = ReplacePattern(SQL, "#*#", "'*'")


    End Sub
    Private Sub ReplaceAccessFuncsWithSQLFuncs(ByRef SQL As String)
        SQL = Replace(SQL, "now()", "getdate()", , , vbTextCompare)

    End Sub

    ''' <summary>
    ''' Every value goes back wrapped in single quotes with embedded ' doubled, whatever its
    ''' original wrapper was. For example, the value It's becomes 'It''s'.
    ''' </summary>
    Private Sub SetStringParametersBackToValues(ByRef SQL As String, ByVal arrStringVals As Object)

        'Set the string values back in the original SQL returning the translated SQL in byref var

        '----------------------------------------------
        'FUNKE:          SetStringParametersBackToValues
        'NAMEN:          Places the strings back in the translated SQL
        '----------------------------------------------
        'PARAMETRI:      [byref] SQL As String
        '                arrStringVals - string values returned by
        '                ParameteriseStringsAndGetStringValueArray
        'VRNE:           -
        '----------------------------------------------------------

        Dim blnConvertedArray As Boolean
        Dim intArrayIndex As Short
        Dim intArrayCount As Short


        If IsArray(arrStringVals) Then
            blnConvertedArray = False
            ' ParameteriseStringsAndGetStringValueArray builds a zero-based array but numbers
            ' tokens from 1, so index 0 maps to @STR1@.
            If LBound(arrStringVals) = 0 Then blnConvertedArray = True
            For intArrayCount = LBound(arrStringVals) To UBound(arrStringVals)
                If blnConvertedArray Then
                    intArrayIndex = intArrayCount + 1
                Else
                    intArrayIndex = intArrayCount
                End If
                ' The closing @ keeps @STR1@ from matching the start of @STR10@.
                SQL = Replace(SQL, "@STR" & intArrayIndex & "@", "'" & Replace(arrStringVals(intArrayCount), "'", "''") & "'")
            Next

        End If
    End Sub

    Private Function IsInsertStatement(ByVal SQL As String) As Boolean
        '----------------------------------------------
        'FUNKE:	        IsInsertStatement
        'DATUM:	        10 Nov 09
        'NAMEN:		    Checks to see if the statement is an insert statement
        '----------------------------------------------
        'PARAMETRI:	    SQL As String
        'VRNE:		    True / False
        '----------------------------------------------

        Dim sqlcopy As String

        sqlcopy = SQL
        '---------------------------------------------------------------
        'strip \r\n\t from the statement before beginning parse
        '---------------------------------------------------------------
        sqlcopy = Replace(sqlcopy, vbCr, "")
        sqlcopy = Replace(sqlcopy, vbLf, "")
        sqlcopy = Replace(sqlcopy, vbCrLf, "")
        sqlcopy = Replace(sqlcopy, vbTab, "")
        sqlcopy = Trim$(sqlcopy)
        '---------------------------------------------------------------
        'Convert all sql to UCASE and remove double spaces
        '---------------------------------------------------------------
        sqlcopy = UCase$(sqlcopy)
        ' A single pass halves runs of spaces, so four spaces become two.
        sqlcopy = Replace(sqlcopy, Space(2), Space(1), , , vbTextCompare)

        ' Like is case-sensitive under binary comparison, which is why the copy is upper-cased
        ' first.
        If sqlcopy Like "INSERT INTO*" Then
            IsInsertStatement = True
        Else
            IsInsertStatement = False
        End If
    End Function
    ''' <summary>
    ''' Returns the text between INSERT INTO and the first "(", trimmed. For example, INSERT INTO
    ''' tblA (x) VALUES (1) gives "tblA". Without a "(" the result is "".
    ''' </summary>
    Private Function GetInsertStatementTableName(ByVal SQL As String) As String
        '----------------------------------------------
        'FUNKE:         GetInsertStatementTableName
        'DATUM:         20 May 11
        'NAMEN:         Get the name of the table an insert statement is trying to insert
        '               data into
        '----------------------------------------------
        'PARAMETRI:     SQL As String
        'VRNE:          Table name
        '----------------------------------------------

        Dim TableName As String = ""
        Dim sqlcopy As String

        sqlcopy = SQL

        '---------------------------------------------------------------
        'strip \r\n\t from the statement before beginning parse
        '---------------------------------------------------------------
        sqlcopy = Replace(sqlcopy, vbCr, "")
        sqlcopy = Replace(sqlcopy, vbLf, "")
        sqlcopy = Replace(sqlcopy, vbCrLf, "")
        sqlcopy = Replace(sqlcopy, vbTab, "")
        sqlcopy = Trim$(sqlcopy)
        '---------------------------------------------------------------
        'change multiple spaces to single spaces
        '--------------------------------------------------------------
        sqlcopy = Replace(sqlcopy, Space(2), Space(1), , , vbTextCompare)

        sqlcopy = Replace(sqlcopy, "INSERT INTO", "", , , vbTextCompare)


        If InStr(sqlcopy, "(") > 0 Then
            TableName = Split(sqlcopy, "(")(0)
            TableName = Trim$(TableName)
        End If

        GetInsertStatementTableName = TableName

    End Function

    ''' <summary>
    ''' Appends a retry after the insert. SQL Server error 544 means an explicit value was given for
    ''' an identity column while IDENTITY_INSERT is off. The insert is then run again with
    ''' IDENTITY_INSERT on, and it is switched off afterwards. When GSesh("SQLCESVD") is true, the
    ''' statement is left as it is.
    ''' </summary>
    Private Sub AddIdentityInsertErrorHandling(ByRef InsertSQL As String)
        '----------------------------------------------
        'FUNKE:	        AddIdentityInsertErrorHandling
        'DATUM:         20 May 11
        'NAMEN:         Adds in the extra code to it can catch if the insert statement
        '               throws an exception because it needs an identity insert of on..
        '----------------------------------------------
        'PARAMETRI:     InsertSQL As String
        'VRNE:          - updates byref variable
        '----------------------------------------------

        Dim TableName As String
        Dim TmpSQL As String

        TableName = GetInsertStatementTableName(InsertSQL)

        TmpSQL = InsertSQL
        If Not GSesh("SQLCESVD") Then
            TmpSQL = TmpSQL & vbCrLf
            TmpSQL = TmpSQL & "if  @@ERROR = 544" & vbCrLf
            TmpSQL = TmpSQL & "begin" & vbCrLf
            TmpSQL = TmpSQL & "set identity_insert " & TableName & " on" & vbCrLf
            ' InsertSQL is appended without a following line break, so "set identity_insert ...
            ' off" relies on the statement's own trailing space as a separator.
            TmpSQL = TmpSQL & InsertSQL
            TmpSQL = TmpSQL & "set identity_insert " & TableName & " off" & vbCrLf
            TmpSQL = TmpSQL & "end" & vbCrLf
        End If

        InsertSQL = TmpSQL

    End Sub
    '--------------------------------------------
    'MODULA:	CAccesstoSQLTranslator
    'FUNKE:	    TokeniseEvdaviaScriptCommands
    'DATUM:	    30 Apr 08
    'NAMEN:		Make sure that the scripting commands used are 'protected'
    '           from the replacements specific to access. The tokenise and
    '           untokenise basically stops the code throwing errors if the
    '           original script line was altered to adhere to sql server
    '           standards
    '           This is only going to tokenise the access scripting commands
    '           should they be used within the table definitions
    'PARAMETRI:	-
    'VRNE:		-
    '--------------------------------------------
    Private Sub TokeniseEvdaviaScriptCommands(ByRef SQL)


        ''This version just does it for PLUG Script commands
        SQL = Replace(SQL, "#IF#", "@@IF@@", , , vbTextCompare)
        SQL = Replace(SQL, "#THEN#", "@@THEN@@", , , vbTextCompare)
        SQL = Replace(SQL, "#COMMENT#", "@@COMMENT@@", , , vbTextCompare)
        SQL = Replace(SQL, "#LABEL#", "@@LABEL@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ERROR#", "@@ERROR@@", , , vbTextCompare)
        SQL = Replace(SQL, "#DEBUG#", "@@DEBUG@@", , , vbTextCompare)
        SQL = Replace(SQL, "#TITLE#", "@@TITLE@@", , , vbTextCompare)
        SQL = Replace(SQL, "#END#", "@@END@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ON_ERROR_BREAK#", "@@ON_ERROR_BREAK@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ON_ERROR_CONTINUE#", "@@ON_ERROR_CONTINUE@@", , , vbTextCompare)
        SQL = Replace(SQL, "#CONFIRM#", "@@CONFIRM@@", , , vbTextCompare)
        SQL = Replace(SQL, "#NO_CONFIRM#", "@@NO_CONFIRM@@", , , vbTextCompare)

        SQL = Replace(SQL, "#SHELL#", "@@SHELL@@", , , vbTextCompare)
        SQL = Replace(SQL, "#SHELL_WAIT#", "@@SHELL_WAIT@@", , , vbTextCompare)
        SQL = Replace(SQL, "#FILECOPY#", "@@FILECOPY@@", , , vbTextCompare)
        SQL = Replace(SQL, "#GOTO#", "@@GOTO@@", , , vbTextCompare)

        SQL = Replace(SQL, "#MB_QUERY#", "@@MB_QUERY@@", , , vbTextCompare)
        SQL = Replace(SQL, "#PUP#", "@@PUP@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ALR#", "@@ALR@@", , , vbTextCompare)
        SQL = Replace(SQL, "#MB_VALUE#", "@@MB_VALUE@@", , , vbTextCompare)
        SQL = Replace(SQL, "#REP_RUN#", "@@REP_RUN@@", , , vbTextCompare)
        SQL = Replace(SQL, "#REP_RUN_WAIT#", "@@REP_RUN_WAIT@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ETL_RUN#", "@@ETL_RUN@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ETL_RUN_WAIT#", "@@ETL_RUN_WAIT@@", , , vbTextCompare)
        SQL = Replace(SQL, "#REP_IMPORT_WITH_CHECK#", "@@REP_IMPORT_WITH_CHECK@@", , , vbTextCompare)
        SQL = Replace(SQL, "#PROCESS_EXIT#", "@@PROCESS_EXIT@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ASSERT_MB_VER#", "@@ASSERT_MB_VER@@", , , vbTextCompare)
        SQL = Replace(SQL, "#INFO_MESSAGE#", "@@INFO_MESSAGE@@", , , vbTextCompare)
        SQL = Replace(SQL, "#SET#", "@@SET@@", , , vbTextCompare)
        SQL = Replace(SQL, "#BEGIN_TRANS#", "@@BEGIN_TRANS@@", , , vbTextCompare)
        SQL = Replace(SQL, "#COMMIT_TRANS#", "@@COMMIT_TRANS@@", , , vbTextCompare)
        SQL = Replace(SQL, "#BEGIN_TRANS#", "@@BEGIN_TRANS@@", , , vbTextCompare)
        SQL = Replace(SQL, "#ROLLBACK_TRANS#", "@@ROLLBACK_TRANS@@", , , vbTextCompare)

        SQL = Replace(SQL, "#SQL#", "@@SQL@@", , , vbTextCompare)

    End Sub

    Private Sub UnTokeniseEvdaviaScriptCommands(ByRef SQL)
        SQL = Replace(SQL, "@@IF@@", "#IF#", , , vbTextCompare)
        SQL = Replace(SQL, "@@THEN@@", "#THEN#", , , vbTextCompare)
        SQL = Replace(SQL, "@@COMMENT@@", "#COMMENT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@LABEL@@", "#LABEL#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ERROR@@", "#ERROR#", , , vbTextCompare)
        SQL = Replace(SQL, "@@DEBUG@@", "#DEBUG#", , , vbTextCompare)
        SQL = Replace(SQL, "@@TITLE@@", "#TITLE#", , , vbTextCompare)
        SQL = Replace(SQL, "@@END@@", "#END#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ON_ERROR_BREAK@@", "#ON_ERROR_BREAK#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ON_ERROR_CONTINUE@@", "#ON_ERROR_CONTINUE#", , , vbTextCompare)

        SQL = Replace(SQL, "@@CONFIRM@@", "#CONFIRM#", , , vbTextCompare)
        SQL = Replace(SQL, "@@NO_CONFIRM@@", "#NO_CONFIRM#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ABORT@@", "#ABORT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@SHELL@@", "#SHELL#", , , vbTextCompare)
        SQL = Replace(SQL, "@@SHELL_WAIT@@", "#SHELL_WAIT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@FILECOPY@@", "#FILECOPY#", , , vbTextCompare)
        SQL = Replace(SQL, "@@GOTO@@", "#GOTO#", , , vbTextCompare)
        SQL = Replace(SQL, "@@MB_QUERY@@", "#MB_QUERY#", , , vbTextCompare)
        SQL = Replace(SQL, "@@PUP@@", "#PUP#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ALR@@", "#ALR#", , , vbTextCompare)
        SQL = Replace(SQL, "@@MB_VALUE@@", "#MB_VALUE#", , , vbTextCompare)
        SQL = Replace(SQL, "@@REP_RUN@@", "#REP_RUN#", , , vbTextCompare)
        SQL = Replace(SQL, "@@REP_RUN_WAIT@@", "#REP_RUN_WAIT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ETL_RUN@@", "#ETL_RUN#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ETL_RUN_WAIT@@", "#ETL_RUN_WAIT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@REP_IMPORT@@", "#REP_IMPORT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@REP_IMPORT_WITH_CHECK@@", "#REP_IMPORT_WITH_CHECK#", , , vbTextCompare)
        SQL = Replace(SQL, "@@PROCESS_EXIT@@", "#PROCESS_EXIT#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ASSERT_MB_VER@@", "#ASSERT_MB_VER#", , , vbTextCompare)
        SQL = Replace(SQL, "@@INFO_MESSAGE@@", "#INFO_MESSAGE#", , , vbTextCompare)
        SQL = Replace(SQL, "@@SET@@", "#SET#", , , vbTextCompare)
        SQL = Replace(SQL, "@@BEGIN_TRANS@@", "#BEGIN_TRANS#", , , vbTextCompare)
        SQL = Replace(SQL, "@@COMMIT_TRANS@@", "#COMMIT_TRANS#", , , vbTextCompare)
        SQL = Replace(SQL, "@@ROLLBACK_TRANS@@", "#ROLLBACK_TRANS#", , , vbTextCompare)
        SQL = Replace(SQL, "@@SQL@@", "#SQL#", , , vbTextCompare)


    End Sub


    Public Function GetTranslatedStatement(ByVal AccessSQLStatement As String) As String
        Dim TranslatedSQL As String
        Dim TempSQL As String
        Dim arrParametrizedStringVal As Object

        TempSQL = AccessSQLStatement
        '---------------------------------------------------------------
        'strip \r\n\t from the statement before beginning parse
        '---------------------------------------------------------------
        TempSQL = Replace(TempSQL, vbCr, " ")
        TempSQL = Replace(TempSQL, vbLf, " ")
        TempSQL = Replace(TempSQL, vbCrLf, " ")
        TempSQL = Replace(TempSQL, vbTab, " ")
        ' The trailing space lets a type name that ends the statement match the " xxx " patterns.
        ' For example, "ALTER TABLE t ADD c counter" ends in " counter ".
        TempSQL = TempSQL & " "

        '---------------------------------------------------------------
        'If CREATE TABLE OR ALTER TABLE whatever then alter some
        '----------------------------------------------------------------
        If IsFieldDefinitionStatement(TempSQL) Then
            ChangeAccessFieldTypesToSQLServerFieldTypes(TempSQL)
            SetDefaultValuesForDateStamps(TempSQL)
            MakeConstraintsUnique(TempSQL)
            ChangeADDCOLUMNtojustADD(TempSQL)
        End If
        '---------------------------------------------------------------
        'Changes the SQL string so that the strings
        'are replaced with @STRx@ tokens and the string values
        'put into an array returned by this function.
        'The strings are then re-inserted back at the end
        'of processing
        '---------------------------------------------------------------
        arrParametrizedStringVal = ParameteriseStringsAndGetStringValueArray(TempSQL)


        'Function needs to be called to make sure that the scripting commands used are 'protected'
        'from the replacements specific to access. The tokenise and
        'untokenise basically stops the code throwing errors if the
        'original script line was altered to adhere to sql server
        'standards
        TokeniseEvdaviaScriptCommands(TempSQL)

        '---------------------------------------------------------------
        'Call the conversion subs in here one by one, the order here
        'can be important. Make sure the code is documented and if
        'just one sub more than likely stays non-returned byref
        '---------------------------------------------------------------
        ConvertAccessDateWrappersToSQL(TempSQL)

        '---------------------------------------------------------------
        'Why do we need this function? Before we put them 
        'back in we need to make sure that there aren't any 
        '@STRx@'s that need tokens
        '----------------------------------------------------------------
        UnTokeniseEvdaviaScriptCommands(TempSQL)

        ' Literals are still tokens here, so text like now() inside quotes is not rewritten.
        ReplaceAccessFuncsWithSQLFuncs(TempSQL)

        '---------------------------------------------------------------
        'Sets the @STR@ chars with real string vals again
        '----------------------------------------------------------------
        SetStringParametersBackToValues(TempSQL, arrParametrizedStringVal)

        ' This runs after literals are restored. A literal containing "(" before the column list
        ' would therefore end up in the table name.
        If IsInsertStatement(TempSQL) Then
            AddIdentityInsertErrorHandling(TempSQL)
        End If

        TranslatedSQL = TempSQL

        '---------------------------------------------------------------
        'A blank insert statement is causing an error, manually catch
        'it here and just return an empty string
        '---------------------------------------------------------------
        TempSQL = TranslatedSQL
        TempSQL = Replace(TempSQL, vbCr, " ")
        TempSQL = Replace(TempSQL, vbLf, " ")
        TempSQL = Replace(TempSQL, vbCrLf, " ")
        TempSQL = Replace(TempSQL, vbTab, " ")

        ' A statement made only of whitespace and line breaks translates to "".
        If Trim(TempSQL) = "" Then TranslatedSQL = ""
        '------------------------------------------------------------------
        'If SQL CE then wrap the TOP 1 keyword value in brackets
        '------------------------------------------------------------------
        If GSesh("SQLCESVD") Then
            TranslatedSQL = Replace(TranslatedSQL, "TOP 1", "TOP(1)")
            TranslatedSQL = Replace(TranslatedSQL, "top 1", "top(1)")
        End If

        GetTranslatedStatement = TranslatedSQL
    End Function

    ''' <summary>
    ''' For example, "ALTER TABLE t ADD COLUMN c long" becomes "ALTER TABLE t add  c long". The
    ''' wrappers are written in lower case and a double space is left where COLUMN was.
    ''' </summary>
    Private Sub ChangeADDCOLUMNtojustADD(ByRef SQL As String)

        SQL = ReplacePattern(SQL, " add *column ", " add * ")

    End Sub
    ''' <summary>
    ''' The table name is the word after the first "TABLE", with "(" treated as a space. For
    ''' example, CREATE TABLE tblX (id counter CONSTRAINT pk PRIMARY KEY) turns " constraint pk "
    ''' into " constraint pk_tblX ".
    ''' </summary>
    Private Sub MakeConstraintsUnique(ByRef SQL As String)
        '----------------------------------------------
        'FUNKE:         MakeConstraintsUnique
        'NAMEN:         Need to make all constraints unique so that we do not get
        '               object already exists errors, so append table name to
        '               constraint names
        '----------------------------------------------
        'PARAMETRI:     [byref] SQL As String
        'VRNE:          -
        '----------------------------------------------

        Dim TempSQL As String
        Dim TableName As String
        Dim BookMark As Short

        TempSQL = SQL

        'Strip format chars first
        TempSQL = Replace(TempSQL, vbCr, " ")
        TempSQL = Replace(TempSQL, vbLf, " ")
        TempSQL = Replace(TempSQL, vbCrLf, " ")
        TempSQL = Replace(TempSQL, vbTab, " ")
        TempSQL = Replace(TempSQL, "(", " ")
        TempSQL = Replace(TempSQL, Space(2), Space(1), , , vbTextCompare)
        TempSQL = Trim$(TempSQL)

        'Get all after table XXXX - this is ok even when create or alter statement
        'are being used because the create and alter statements are chopped up earlier.
        BookMark = InStr(1, TempSQL, "TABLE", vbTextCompare)
        TempSQL = Mid$(TempSQL, BookMark)

        'Get table name
        TableName = Split(TempSQL, Space(1), , vbTextCompare)(1)

        'Make de constraint names unique 
        'Appended by an underscore, throw-away char
        SQL = ReplacePattern(SQL, " constraint * ", " constraint *_" & TableName & " ")

    End Sub
    ''' <summary>
    ''' Each Access type is matched with a leading space and a following space, comma or ")". This
    ''' way column names that merely contain the word, such as startdate, are left alone. " long "
    ''' becomes " int " before " integer " is handled, and the produced " int " cannot match "
    ''' integer ".
    ''' </summary>
    Private Sub ChangeAccessFieldTypesToSQLServerFieldTypes(ByRef SQL As String)
        '---------------------------------------------------------------------
        ':UPDATES
        '*06/06/07*-Added counter-int identity(1,1) to 'count to fix below
        '*09/10/08*-Added support to long - just made it an integer fieldtype
        '---------------------------------------------------------------------

        '---------------------------------------------------------------
        'Counter Types
        '---------------------------------------------------------------
        SQL = Replace(SQL, " counter ", " int not null identity(1,1) ", , , vbTextCompare)
        SQL = Replace(SQL, " counter,", " int not null identity(1,1),", , , vbTextCompare)
        SQL = Replace(SQL, " counter)", " int not null identity(1,1))", , , vbTextCompare)

        '================================================================================
        ' INSERT MISSING MONEY/CURRENCY DATA TYPE - FEB 06 2009
        '--------------------------------------------------------------- MONEY
        SQL = Replace(SQL, " currency ", " money ", , , vbTextCompare)
        SQL = Replace(SQL, " currency,", " money,", , , vbTextCompare)
        SQL = Replace(SQL, " currency)", " money)", , , vbTextCompare)

        '---------------------------------------------------------------
        'Long to integer
        '---------------------------------------------------------------
        SQL = Replace(SQL, " long ", " int ", , , vbTextCompare)
        SQL = Replace(SQL, " long,", " int,", , , vbTextCompare)
        SQL = Replace(SQL, " long)", " int)", , , vbTextCompare)

        SQL = Replace(SQL, " integer ", " smallint ", , , vbTextCompare)
        SQL = Replace(SQL, " integer,", " smallint,", , , vbTextCompare)
        SQL = Replace(SQL, " integer)", " smallint)", , , vbTextCompare)

        SQL = Replace(SQL, " date ", " datetime ", , , vbTextCompare)
        SQL = Replace(SQL, " date,", " datetime,", , , vbTextCompare)
        SQL = Replace(SQL, " date)", " datetime)", , , vbTextCompare)

        '---------------------------------------------------------------
        'Text to Varchar
        '20/06/2007
        '---------------------------------------------------------------
        SQL = Replace(SQL, " text(", " varchar(", , , vbTextCompare)
        SQL = Replace(SQL, " text (", " varchar (", , , vbTextCompare)
        SQL = Replace(SQL, " text  (", " varchar  (", , , vbTextCompare)

        ' When GSesh("SQLCESVD") is true, the string and memo types map to the N-prefixed Unicode
        ' types instead.
        If Not GSesh("SQLCESVD") Then
            SQL = Replace(SQL, " string ", " varchar(1000) ", , , vbTextCompare)
            SQL = Replace(SQL, " string,", " varchar(1000),", , , vbTextCompare)
            SQL = Replace(SQL, " string)", " varchar(1000))", , , vbTextCompare)

        Else
            '10/15/2012 TO PERMIT ASSERT STRING TYPE TO BE COMPLIANT FOR SQL CE 4.0
            SQL = Replace(SQL, " string ", " nvarchar(1000) ", , , vbTextCompare)
            SQL = Replace(SQL, " string,", " nvarchar(1000),", , , vbTextCompare)
            SQL = Replace(SQL, " string)", " nvarchar(1000))", , , vbTextCompare)

        End If

        'Added Text Type
        If Not GSesh("SQLCESVD") Then
            SQL = Replace(SQL, " memo ", " text ", , , vbTextCompare)
            SQL = Replace(SQL, " memo,", " text,", , , vbTextCompare)
            SQL = Replace(SQL, " memo)", " text)", , , vbTextCompare)

        Else
            SQL = Replace(SQL, " memo ", " ntext ", , , vbTextCompare)
            SQL = Replace(SQL, " memo,", " ntext,", , , vbTextCompare)
            SQL = Replace(SQL, " memo)", " ntext)", , , vbTextCompare)
        End If

        '---------------------------------------------------------------
        'Added Boolean-> tinyint
        '---------------------------------------------------------------
        SQL = Replace(SQL, " boolean ", " tinyint ", , , vbTextCompare)
        SQL = Replace(SQL, " boolean,", " tinyint,", , , vbTextCompare)
        SQL = Replace(SQL, " boolean)", " tinyint)", , , vbTextCompare)

        '---------------------------------------------------------------
        'Added Number data type here. Just prototype now. Just here to
        'get QA to parse the data type. QA should be dataType
        'restricted so database architect cant be an arse with factor field
        'type and it not be backend database independent.
        '13/07/2007
        '---------------------------------------------------------------
        SQL = Replace(SQL, " number ", " float ", , , vbTextCompare)
        SQL = Replace(SQL, " number,", " float,", , , vbTextCompare)
        SQL = Replace(SQL, " number)", " float)", , , vbTextCompare)


        'varchar camn be either varchar or nvarchar. This does not matter 
        'because the increased space used by the data type nvarchar in 
        'shit like evdavia logs is negligible. The type is excellent for 
        'storing metadata data
        '------------------------------------------------------------------
        If GSesh("SQLCESVD") Then
            ' This runs last, so it also converts the varchar produced from text(n) and string
            ' above.
            SQL = Replace(SQL, " varchar", " nvarchar", , , vbTextCompare)
        End If
    End Sub

    ''' <summary>
    ''' Single quotes are doubled first. Doubled double quotes are then parked in a placeholder so
    ''' they survive the " to ' swap and come back as a single ". For example, "It's" becomes
    ''' 'It''s'.
    ''' </summary>
    Private Sub ChangeAccessStringDelimiterToSQLServerStringDelimiter(ByRef SQL As String)

        SQL = Replace(SQL, "'", "''", , , 0)
        SQL = Replace(SQL, """""", "<TEMPHOLDER12349080BLAHBLAHBLAH>", , , 0)
        SQL = Replace(SQL, """", "'", , , 0)
        SQL = Replace(SQL, "<TEMPHOLDER12349080BLAHBLAHBLAH>", """", , , 0)

    End Sub

    ''' <summary>
    ''' This runs after the type rewrites. For example, dt_stamp datetime not null becomes dt_stamp
    ''' datetime not null default getdate(). ALTER ... COLUMN statements are skipped.
    ''' </summary>
    Private Sub SetDefaultValuesForDateStamps(ByRef SQL As String)
        '03/09/2009
        'If we are doing an alter column then we dont want to default the value

        'this should be fixed later to work on a general datestamp default
        'basis but currently just dt_stamp
        If Not UCase$(SQL) Like "*ALTER*COLUMN*" Then
            SQL = ReplacePattern(SQL, "dt_stamp*null", "dt_stamp*null default getdate()")
        End If

    End Sub


    '--------------------------------------------
    'MODULA:	CAccesstoSQLTranslator
    'FUNKE:	    ReplacePattern
    'DATUM:	    05/07/2004
    'NAMEN:		A replacement function to replace !XXXX! with '@XXXX@'
    'PARAMETRI:	-
    'VRNE:		-
    '--------------------------------------------
    Private Function ReplacePattern(ByVal SearchString As String, ByVal SearchPattern As String, ByVal ReplacementPattern As String) As String
        Dim SearchStart, ReplacementStart As String
        Dim SearchEnd, ReplacementEnd As String
        Dim Segments As Object
        Dim SearchFromIndex As Integer
        Dim TempString As String
        Dim Found As Boolean

        'Set values per search and replace
        SearchStart = Split(SearchPattern, "*")(0)
        SearchEnd = Split(SearchPattern, "*")(1)
        ReplacementStart = Split(ReplacementPattern, "*")(0)
        ReplacementEnd = Split(ReplacementPattern, "*")(1)

        'Main loop controls
        Found = False
        SearchFromIndex = 1

        TempString = SearchString

        Do Until Found

            Segments = FindPattern(TempString, SearchPattern, SearchFromIndex)
            If IsDBNull(Segments) Then
                Found = True
            Else
                ' Segments are {start of opening wrapper, end of opening wrapper, start of closing
                ' wrapper, end of closing wrapper}. The kept middle runs from Segments(1)+1 for
                ' Segments(2)-Segments(1)-1 characters.
                TempString = Mid$(TempString, 1, Segments(0) - 1) & _
                                    ReplacementStart & _
                                    Mid$(TempString, Segments(1) + 1, (Segments(2) - Segments(1)) - 1) & _
                                    ReplacementEnd & _
                                    Mid$(TempString, Segments(3) + 1)
                SearchFromIndex = Segments(3) + 1
                ' The search resumes just after the replaced match. It is shifted by the length
                ' change of both wrappers, so inserted text is not searched again.
                SearchFromIndex = SearchFromIndex + (Len(ReplacementStart) - Len(SearchStart))
                SearchFromIndex = SearchFromIndex + (Len(ReplacementEnd) - Len(SearchEnd))

            End If
        Loop


        ReplacePattern = TempString

    End Function
    '----------------------------------------------
    'FUNKE:          FindPattern
    'DATUM:          30 Jun 4
    'NAMEN:          finds !col1! in !col1!=!date1!
    '----------------------------------------------
    'PARAMETRI:      SearchString As String
    '                SearchPattern As String
    '                StartSearchIndex As Integer
    'VRNE:           Array of the start and end indexes of both wrappers or null val
    '----------------------------------------------

    Private Function FindPattern(ByVal SearchString As String, ByVal SearchPattern As String, ByVal StartSearchIndex As Integer)

        Dim SStrt, SEnd As Short
        Dim RStrt, REnd As Short
        Dim SearchWrapStart As String
        Dim SearchWrapEnd As String
        Dim pattern
        Dim TempString As String


        pattern = Split(SearchPattern, "*")
        If Not UBound(pattern) = 1 Then
            Err.Raise(vbObjectError + 123, "Find Pattern", "Invalid search pattern : " & SearchPattern)
        End If
        SearchWrapStart = LCase(pattern(0))
        SearchWrapEnd = LCase(pattern(1))
        TempString = LCase(SearchString)

        SStrt = InStr(StartSearchIndex, TempString, SearchWrapStart)
        If SStrt > 0 Then
            SEnd = SStrt + Len(SearchWrapStart) - 1
            RStrt = InStr(SEnd + 1, TempString, SearchWrapEnd)
            If RStrt > 0 Then
                REnd = RStrt + Len(SearchWrapEnd) - 1
                FindPattern = New Object() {SStrt, SEnd, RStrt, REnd}
            Else
                FindPattern = System.DBNull.Value
            End If
        Else
            FindPattern = System.DBNull.Value
        End If

    End Function

    '--------------------------------------------
    'MODULA:	CAccesstoSQLTranslator
    'FUNKE:	    IsFieldDefinitionStatement
    'DATUM:	    20/06/2007
    'NAMEN:		Checks to see if the statement is an init table statement
    '           or an alter statement
    'PARAMETRI:
    'VRNE:		True / False
    '--------------------------------------------
    '-------------------------------------------------------------------
    'Hierarchy:
    '-------------------------------------------------------------------
    'Lvl1 :      GetTranslatedStatement
    'Lvl2 :                 IsFieldDefinitionStatement
    '-------------------------------------------------------------------
    Private Function IsFieldDefinitionStatement(ByVal SQL As String) As Boolean
        Dim SQLCopy As String
        Dim FieldDefs As Boolean

        FieldDefs = False
        SQLCopy = SQL

        '---------------------------------------------------------------
        'Strip ifconfusing text stuff
        '---------------------------------------------------------------
        SQLCopy = Replace(SQLCopy, vbCr, " ")
        SQLCopy = Replace(SQLCopy, vbLf, " ")
        SQLCopy = Replace(SQLCopy, vbCrLf, " ")
        SQLCopy = Replace(SQLCopy, vbTab, " ")
        SQLCopy = Trim(SQLCopy)
        SQLCopy = UCase$(SQLCopy)


        '---------------------------------------------------------------
        'First check if create statement
        '---------------------------------------------------------------
        If SQLCopy Like "CREATE*" Then FieldDefs = True
        If SQLCopy Like "ALTER*" Then FieldDefs = True

        '---------------------------------------------------------------
        'Find if alter create statement is an alter table add field job
        '---------------------------------------------------------------
        SQLCopy = Replace(SQLCopy, "  ", " ")

        If SQLCopy Like "CREATE INDEX*" Then FieldDefs = False
        If SQLCopy Like "CREATE VIEW*" Then FieldDefs = False
        If SQLCopy Like "ALTER TABLE*DROP CONSTRAINT*" Then FieldDefs = False
        IsFieldDefinitionStatement = FieldDefs

    End Function

    '---------------------------------------------------------------
    'MODULA:	    CAccessToSQLTranslator
    'FUNKE:	        areStringsWrappedInDQuotes
    'PARAMETRI:			
    '---------------------------------------------------------------
    Private Function AreStringsWrappedInDQuotes(ByVal SQL As String) As Boolean

        Dim SQuote As Short
        Dim DQuote As Short

        SQuote = InStr(1, SQL, "'", vbBinaryCompare)
        DQuote = InStr(1, SQL, """", vbBinaryCompare)


        If SQuote > 0 Then
            If DQuote > 0 And DQuote < SQuote Then
                AreStringsWrappedInDQuotes = True
            Else
                AreStringsWrappedInDQuotes = False
            End If
        Else
            AreStringsWrappedInDQuotes = True
        End If

    End Function


    Private Function ParameteriseStringsAndGetStringValueArray(ByRef SQL As String)
        '----------------------------------------------
        'FUNKE:	        ParameteriseStringsAndGetStringValueArray
        'NAMEN:		    Replaces every string in the SQL with an @STRx@ token
        '               and returns the string values in an array
        '               Tested for nested strings 01/01/2010
        '----------------------------------------------
        'PARAMETRI:	    [byref] SQL As String
        'VRNE:		    Array of string values
        '----------------------------------------------

        '---------------------------------------------------------------
        'Vars
        '---------------------------------------------------------------
        Dim I As Short
        Dim SChar As Short
        Dim QIStart As Short
        Dim QIEnd As Short
        Dim SegmentStart As Short
        Dim SegmentEnd As Short
        Dim IValStr As String
        Dim StringVal As String
        Dim arrWrapperCoords
        Dim arrStringVal
        Dim StringWrapperType As String

        '---------------------------------------------------------------------
        'Get string wrapper coords - returns array of piquote indexes
        '---------------------------------------------------------------------

        arrWrapperCoords = GetSQLStringWrapperCoords(SQL)

        '---------------------------------------------------------------------
        'Initialise
        '---------------------------------------------------------------------
        I = 1
        IValStr = ""

        If IsArray(arrWrapperCoords) Then

            For SChar = LBound(arrWrapperCoords) To UBound(arrWrapperCoords) Step 2 'SChar = StringChar
                QIStart = arrWrapperCoords(SChar)
                QIEnd = arrWrapperCoords(SChar + 1)

                'Extract string type
                StringWrapperType = Mid$(SQL, QIStart, 1)


                If SChar = LBound(arrWrapperCoords) Then       'SChar is '
                    SegmentStart = 1
                Else
                    ' Each segment starts just after the previous closing quote. The text after
                    ' the last closing quote is added once, on the final pair.
                    SegmentStart = arrWrapperCoords(SChar - 1) + 1
                End If

                If SChar = UBound(arrWrapperCoords) - 1 Then      'SChar is '
                    SegmentEnd = Len(SQL)
                Else
                    SegmentEnd = 0
                End If

                'Pop the string value into the string value array
                StringVal = Mid$(SQL, QIStart + 1, QIEnd - QIStart - 1)

                'Check for double string wrappers and GET RID OF 'em. 
                'This is to replace the pair of string markers with 
                'a single value when putting the string into the string array!

                'Get Rid Of Double Wrappers
                If StringWrapperType = """" Then StringVal = Replace(StringVal, """""", """")

                'Get Rid Of Single Wrappers
                If StringWrapperType = "'" Then StringVal = Replace(StringVal, "''", "'")

                If Not IsArray(arrStringVal) Then
                    ReDim arrStringVal(0)
                Else
                    ReDim Preserve arrStringVal(UBound(arrStringVal) + 1)
                End If
                arrStringVal(UBound(arrStringVal)) = StringVal

                'Pop the string value 
                IValStr = IValStr & Mid$(SQL, SegmentStart, QIStart - SegmentStart) & "@STR" & I & "@"
                If SChar = UBound(arrWrapperCoords) - 1 Then     'SChar is '
                    IValStr = IValStr & Mid$(SQL, QIEnd + 1)
                End If
                I = I + 1
            Next

            SQL = IValStr
        End If

        ParameteriseStringsAndGetStringValueArray = arrStringVal

    End Function

    '--------------------------------------------
    'MODULA:	CAccesstoSQLTranslator
    'FUNKE:	    GetSQLStringWrapperCoords
    'DATUM:	    01/05/2008
    'NAMEN:		Returns an array containing the indexes of where the
    '           string wrappers are found in SQL
    '           This version revised to include double quotes
    'PARAMETRI:	SQL     AS String
    '           SQL with strings
    'VRNE:		Array or null val
    '           of coords
    '--------------------------------------------
    '---------------------------------------------------------------------
    'HIERARCHY:
    'LVL      :ParameteriseStringsAndGetStringValueArray
    'LVL1 2   :           GetSQLStringWrapperCoords
    '---------------------------------------------------------------------
    Private Function GetSQLStringWrapperCoords(ByVal SQL As String)
        '----------------------------------------------
        'FUNKE:	GetSQLStringWrapperCoords
        'NAMEN:		Returns array of where strings are indexed in SQL,
        '           doubled wrappers inside a string are skipped
        'PARAMETRI:	SQL as String
        'VRNE:		indexes
        '----------------------------------------------

        Dim StartQte, SQuote, DQuote, EndQte As Short
        Dim Cont, BoolCont As Boolean
        Dim QChar As Short
        Dim WrapString As String
        Dim Coords As Object = System.DBNull.Value

        QChar = 1
        Cont = False

        Do Until Cont = True
            SQuote = InStr(QChar, SQL, "'", vbBinaryCompare)
            DQuote = InStr(QChar, SQL, """", vbBinaryCompare)

            StartQte = 0
            If (SQuote > 0 And DQuote > 0 And SQuote < DQuote) Or (SQuote > 0 And DQuote <= 0) Then
                WrapString = "'"
                StartQte = SQuote
            End If

            If (SQuote > 0 And DQuote > 0 And DQuote < SQuote) Or (DQuote > 0 And SQuote <= 0) Then
                WrapString = """"
                StartQte = DQuote
            End If

            If StartQte > 0 Then
                QChar = StartQte + 1
                BoolCont = False
                Do Until BoolCont = True
                    EndQte = InStr(QChar, SQL, WrapString, vbBinaryCompare)
                    If EndQte > 0 Then
                        ' A closing quote in the last position ends the whole scan, because no
                        ' doubled wrapper can follow it.
                        If EndQte = Len(SQL) Then
                            BoolCont = True
                            Cont = True
                        Else
                            If Mid$(SQL, EndQte + 1, 1) = WrapString Then
                                QChar = EndQte + 2
                            Else
                                BoolCont = True
                                QChar = EndQte + 1
                            End If
                        End If
                        If BoolCont Then
                            If IsDBNull(Coords) Then
                                ReDim Coords(1)
                            Else
                                ReDim Preserve Coords(UBound(Coords) + 2)
                            End If
                            Coords(UBound(Coords) - 1) = StartQte
                            Coords(UBound(Coords)) = EndQte
                        End If
                    Else
                        BoolCont = False
                        Exit Do
                    End If
                Loop
                If BoolCont = False Then Err.Raise(vbObjectError + 123, , "Couldn't find string closing ' or "" in FixSQLStrings")
            Else
                Cont = True
            End If
        Loop

        GetSQLStringWrapperCoords = Coords

    End Function

End Class
