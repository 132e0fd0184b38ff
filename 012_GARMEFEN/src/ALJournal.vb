' Holds a journal entry row from the journals table and maps its properties to columns through the
' base class field maps. Setting JournalDate reads the period calendar in company_dim and fills
' JournalPeriod and JournalYear, trying the current year's twelve periods first and the prior
' year's second. Save refuses a journal whose date matched neither. The two export methods read
' every journal through GetListOf, keep those whose JournalYear equals the requested year and
' write them as CSV in two fixed column layouts, quoting each value through WCSVField. The
' classification flag is mapped, and in ExportToCSV filtered, only when the classification_jrnl
' column exists.
Imports System.IO
Imports FENVELIN

Public Class ALJournal
    Inherits CDataEntity

    Private mstrName As String = ""
    Private mstrAccountCode As String
    Private mstrContraAccountCode As String
    Private mstrCostCode As String
    Private dtJournalDate As Date
    Private mdblDebitAmount As Double
    Private mdblCreditAmount As Double
    Private mstrReference As String
    Private mlngPeriod As Long
    Private mlngYear As Long
    Private mlngCompanyID As Long
    Private mblnClassificationJournal As Boolean

    Public Sub New(ByVal ConnectionString As String)
        ' Binds the entity to the journals table, with the id column exposed as the ID property.
        MyBase.New("journals", "id", "ID", ConnectionString, True)
    End Sub

    '@GETTERS
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Public Property AccountCode() As String
        Get
            AccountCode = mstrAccountCode
        End Get
        Set(ByVal value As String)
            mstrAccountCode = value
        End Set
    End Property

    Public Property ContraAccountCode() As String
        Get
            ContraAccountCode = mstrContraAccountCode
        End Get
        Set(ByVal value As String)
            mstrContraAccountCode = value
        End Set
    End Property

    Public Property CostCode() As String
        Get
            CostCode = mstrCostCode
        End Get
        Set(ByVal value As String)
            mstrCostCode = value
        End Set
    End Property

    Public Property ClassificationJournal() As Boolean
        Get
            ClassificationJournal = mblnClassificationJournal
        End Get
        Set(ByVal value As Boolean)
            mblnClassificationJournal = value
        End Set
    End Property

    Public Property JournalDate() As Date
        Get
            JournalDate = dtJournalDate
        End Get
        Set(ByVal value As Date)
            Dim lngYear As Long
            dtJournalDate = value
            ' Only the first company returned is read. Its Period12End year becomes the journal
            ' year, and if the list is empty the year stays 0.
            For Each oCompany As ALCompany In New ALCompany(ConnectionString).GetListOf
                lngYear = oCompany.Period12End.Year
                Exit For
            Next

            'Now derive the period
            Dim lngPeriod As Long = DerivePeriodFromDate(dtJournalDate, False)
            ' -1 means the date is outside every current-year period, so the prior-year columns
            ' are tried. A match there is dated one year earlier, so when Period12End falls in
            ' year Y, a date in prior period 5 gives period 5 and year Y-1.
            If lngPeriod = -1 Then 'may be a prior year journal     
                lngPeriod = DerivePeriodFromDate(dtJournalDate, True)
                If lngPeriod <> -1 Then
                    lngYear -= 1
                End If
            End If

            ' This setter overwrites JournalPeriod and JournalYear, so any explicit value for them
            ' must be set after JournalDate to last. When no period matches, only the period
            ' becomes -1 and the year keeps its old value.
            If lngPeriod <> -1 Then
                JournalPeriod = lngPeriod
                JournalYear = lngYear
            Else
                JournalPeriod = -1
            End If
        End Set
    End Property

    Public Property JournalPeriod() As Long
        Get
            JournalPeriod = mlngPeriod
        End Get
        Set(ByVal value As Long)
            mlngPeriod = value
        End Set
    End Property

    Public Property JournalYear() As Long
        Get
            JournalYear = mlngYear
        End Get
        Set(ByVal value As Long)
            mlngYear = value
        End Set
    End Property

    Public Property DebitAmount() As Double
        Get
            DebitAmount = mdblDebitAmount
        End Get
        Set(ByVal value As Double)
            mdblDebitAmount = value
        End Set
    End Property

    Public Property CreditAmount() As Double
        Get
            CreditAmount = mdblCreditAmount
        End Get
        Set(ByVal value As Double)
            mdblCreditAmount = value
        End Set
    End Property


    Public Property Reference() As String
        Get
            Reference = mstrReference
        End Get
        Set(ByVal value As String)
            mstrReference = value
        End Set
    End Property

    Public Property CompanyID() As Long
        Get
            CompanyID = mlngCompanyID
        End Get
        Set(ByVal value As Long)
            mlngCompanyID = value
        End Set
    End Property

#Region " Base class overridables "

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        ' The factory passes on this instance's connection string, so the objects built for
        ' GetListOf and searches read the same database.
        GetNewInstance = New ALJournal(ConnectionString)
    End Function

    '@object used to set object level exposers for child object (Collections)
    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    ' ##################################################################
    '@object Using this method derived classes can set property maps
    '   to fields in the persistance store.
    '   Mapping infrormatoin is used for saving, deleting, finding,
    '   create new objects.
    Protected Overrides Sub SetFieldPropertyMappings()
        '@field,exposed property, SQLFormatEnum, string length
        AddFieldPropertyMap("company_id", "CompanyID", CData.SQLFormatEnum.SQLNumber)
        ' The fourth argument is the string length, so description and reference are limited to
        ' 100 characters.
        AddFieldPropertyMap("description", "Name", CData.SQLFormatEnum.SQLString, 100)
        AddFieldPropertyMap("account_code", "AccountCode", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("contra_account_code", "ContraAccountCode", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("cost_code", "CostCode", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("jrnl_date", "JournalDate", CData.SQLFormatEnum.SQLDate)
        AddFieldPropertyMap("debit_amnt", "DebitAmount", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("credit_amnt", "CreditAmount", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("reference", "Reference", CData.SQLFormatEnum.SQLString, 100)
        AddFieldPropertyMap("period", "JournalPeriod", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("jrnl_year", "JournalYear", CData.SQLFormatEnum.SQLNumber)

        ' The classification column is mapped only when the database has it, so the same class
        ' loads and saves against a journals table with or without that column.
        If SupportsClassificationJournals Then
            AddFieldPropertyMap("classification_jrnl", "ClassificationJournal", CData.SQLFormatEnum.SQLNumber)
        End If

    End Sub

    Public ReadOnly Property SupportsClassificationJournals() As Boolean
        Get
            ' The check queries the schema on every read, so in ExportToCSV it runs once for each
            ' journal in the list.
            Return (New CData(ConnectionString)).DoesFieldExist("journals", "classification_jrnl")
        End Get
    End Property

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function
#End Region

    Public Sub ExportToCSV(ByVal FileName As String, ByVal Year As Long, ByVal AddHeaders As Boolean)

        Dim str As String = ""
        Dim blnExport As Boolean
        Dim strWriteheader As String = ""

        ' Journals flagged as classification journals are left out when the column exists. Without
        ' the column every journal is a candidate, and then only JournalYear decides.
        For Each oJournal As ALJournal In GetListOf()
            If oJournal.SupportsClassificationJournals Then
                blnExport = Not oJournal.ClassificationJournal
            Else
                blnExport = True
            End If
            If blnExport Then
                With oJournal
                    If .JournalYear = Year Then

                        '@Write out each row of the Journal Entry
                        str = str & WCSVField(.JournalPeriod) & ","
                        ' The invariant culture is used, so "/" is always written as the date
                        ' separator whatever the machine's culture.
                        str = str & WCSVField(.JournalDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)) & ","
                        ' The row has 18 fields to match the 18 header names. Fixed values fill
                        ' the columns this entity has no data for: "G" in GDC, 0 tax, an empty
                        ' open item, exchange rates of 1, batch and discount values of 0.
                        str = str & WCSVField("G") & ","
                        str = str & WCSVField(.AccountCode) & ","
                        str = str & WCSVField(.Reference) & ","
                        str = str & WCSVField(.Name) & ","
                        ' The amount is the net of the two sides, signed: debit 100 and credit 40
                        ' give 60, while debit 0 and credit 25 give -25. The same figure is
                        ' repeated as the home amount in the last column.
                        str = str & WCSVField((.DebitAmount - .CreditAmount).ToString) & ","
                        str = str & WCSVField((0).ToString) & ","
                        str = str & WCSVField((0).ToString) & ","
                        str = str & WCSVField("") & ","
                        str = str & WCSVField(.CostCode) & ","
                        str = str & WCSVField(.ContraAccountCode) & ","
                        str = str & WCSVField((1).ToString) & ","
                        str = str & WCSVField((1).ToString) & ","
                        str = str & WCSVField((0).ToString) & ","
                        str = str & WCSVField((0).ToString) & ","
                        str = str & WCSVField((0).ToString) & ","
                        str = str & WCSVField((.DebitAmount - .CreditAmount).ToString)
                        str = str & vbCrLf
                    End If
                End With 'oJournal
            End If
        Next

        ' The header is built only on request and is written in front of the rows, but only when
        ' at least one row was produced.
        If AddHeaders Then
            '@add header row
            strWriteheader = strWriteheader & "Period" & ","
            strWriteheader = strWriteheader & "Date" & ","
            strWriteheader = strWriteheader & "GDC" & ","
            strWriteheader = strWriteheader & "Account" & ","
            strWriteheader = strWriteheader & "Reference" & ","
            strWriteheader = strWriteheader & "Description" & ","
            strWriteheader = strWriteheader & "Amount" & ","
            strWriteheader = strWriteheader & "Tax Type" & ","
            strWriteheader = strWriteheader & "Tax Amount" & ","
            strWriteheader = strWriteheader & "Open Item" & ","
            strWriteheader = strWriteheader & "Cost Code" & ","
            strWriteheader = strWriteheader & "Conta Account" & ","
            strWriteheader = strWriteheader & "Exchange Rate" & ","
            strWriteheader = strWriteheader & "Bank Exchange Rate" & ","
            strWriteheader = strWriteheader & "Batch ID" & ","
            strWriteheader = strWriteheader & "Discount Tax Type" & ","
            strWriteheader = strWriteheader & "Discount Tax Amount" & ","
            strWriteheader = strWriteheader & "Home Amount"
            strWriteheader = strWriteheader & vbCrLf
        End If

        '@Export the file
        If str.Length > 0 Then
            ' The file is created or overwritten in one write of the header plus all rows.
            Using swr As StreamWriter = New StreamWriter(FileName)
                swr.Write(strWriteheader & str)
                swr.Close()
                swr.Dispose()
            End Using
        Else
            ' An empty result is reported as an error rather than writing a header-only or empty
            ' file, so callers must catch it when a year has no journals.
            Throw New Exception("No journals have been created to export.")
        End If
    End Sub

    ''' <summary>
    ''' Writes the same journals in an 11-column layout. Unlike ExportToCSV it does not skip
    ''' classification journals, and the amount is unsigned, with its direction carried by the last
    ''' column.
    ''' </summary>
    Public Sub ExportToCSVEvolution(ByVal FileName As String, ByVal Year As Long, ByVal AddHeaders As Boolean)

        Dim str As String = ""
        Dim strWriteheader As String = ""

        '@Write out each row of the Journal Entry
        For Each oJournal As ALJournal In GetListOf
            With oJournal
                If .JournalYear = Year Then
                    str = str & WCSVField(.JournalDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)) & ","
                    str = str & WCSVField(.Name) & ","
                    str = str & WCSVField(.Reference) & ","
                    ' Math.Abs drops the sign. For example debit 0 and credit 25 write 25 here,
                    ' and the Is Debit column then gets "N".
                    str = str & WCSVField(Math.Abs(.DebitAmount - .CreditAmount).ToString()) & "," 'Amount
                    str = str & WCSVField("N".ToString()) & "," 'Is Use Tax
                    str = str & WCSVField((0).ToString()) & "," 'Use Tax Type
                    str = str & WCSVField("".ToString()) & "," 'Use Tax Account
                    str = str & WCSVField((1).ToString()) & "," 'Tax %
                    str = str & WCSVField("".ToString()) & "," 'Project
                    str = str & WCSVField(.AccountCode) & "," 'Account
                    ' A net of exactly zero counts as a debit and writes "Y".
                    If .DebitAmount - .CreditAmount < 0 Then
                        str = str & WCSVField("N".ToString()) 'Is Debit
                    Else
                        str = str & WCSVField("Y".ToString())
                    End If
                    str = str & vbCrLf 'newline

                End If
            End With 'oJournal
        Next

        If AddHeaders Then
            '@add header row
            strWriteheader = strWriteheader & "TxDate" & ","
            strWriteheader = strWriteheader & "Description" & ","
            strWriteheader = strWriteheader & "Reference" & ","
            strWriteheader = strWriteheader & "Amount" & ","
            strWriteheader = strWriteheader & "UseTax" & ","
            strWriteheader = strWriteheader & "TaxType" & ","
            strWriteheader = strWriteheader & "Tax Account" & ","
            strWriteheader = strWriteheader & "Tax" & ","
            strWriteheader = strWriteheader & "Project" & ","
            strWriteheader = strWriteheader & "Account" & ","
            strWriteheader = strWriteheader & "Is Debit"
            strWriteheader = strWriteheader & vbCrLf
        End If

        '@Export the file
        If str.Length > 0 Then
            Using swr As StreamWriter = New StreamWriter(FileName)
                swr.Write(strWriteheader & str)
                swr.Close()
                swr.Dispose()
            End Using
        Else
            Throw New Exception("No journals have been created to export.")
        End If

    End Sub

    ''' <summary>
    ''' Null or empty gives an empty field. Quotes are added when the value contains a comma,
    ''' a double quote or a line break; double quotes inside a value are doubled.
    ''' </summary>
    Private Function WCSVField(ByVal FieldStr As String) As String
        '@POST: Returns it as a csv field (with quotes if needed)
        If String.IsNullOrEmpty(FieldStr) Then
            ' An empty field is written as nothing between the commas, so a missing reference or
            ' cost code leaves an empty column.
            Return ""
        End If
        ' Quoting is needed only when the value would break the row. For example a,b becomes
        ' "a,b", and say "hi" becomes "say ""hi""" with the inner quotes doubled.
        If FieldStr.Contains(",") OrElse FieldStr.Contains("""") OrElse FieldStr.Contains(vbCr) OrElse FieldStr.Contains(vbLf) Then
            FieldStr = Chr(34) & FieldStr.Replace("""", """""") & Chr(34)
        End If
        Return FieldStr
    End Function

    Public ReadOnly Property MinCompanyID() As Long
        Get
            ' Returns the lowest id in company_dim, read straight from the table and not through
            ' the entity.
            Return (New CData(ConnectionString)).ExecuteScalar("SELECT MIN(id) FROM company_dim")
        End Get
    End Property

    Public ReadOnly Property GetListOfJournalYears() As ArrayList
        Get
            ' Lists each year that has journals once, in no set order, as read from the jrnl_year
            ' column.
            Return (New CData(ConnectionString)).GetDataArrayList("SELECT DISTINCT jrnl_year FROM journals")
        End Get
    End Property

    ''' <summary>
    ''' Scans periods 1 to 12 in the first company_dim row, reading columns named per1_start to
    ''' per12_end, or prior1_start to prior12_end when asked. A period whose start or end is null is
    ''' skipped. The first period whose range holds the date, ends included, is returned. For
    ''' example a date equal to per3_end returns 3, and a date matching no period returns -1.
    ''' </summary>
    Private Function DerivePeriodFromDate(ByVal dtDate As Date, ByVal UsePriorYearPeriods As Boolean) As Integer

        Dim oData As CData

        Try
            oData = New CData(ConnectionString)
            Dim dtTable As DataTable = oData.GetDataTable("SELECT TOP 1 * FROM company_dim")
            Dim strPeriodsColumn As String
            If UsePriorYearPeriods Then strPeriodsColumn = "prior" Else strPeriodsColumn = "per"
            For lngPeriod As Integer = 1 To 12
                If (Not IsDBNull(dtTable.Rows(0)(strPeriodsColumn & lngPeriod.ToString & "_start"))) And _
                    (Not IsDBNull(dtTable.Rows(0)(strPeriodsColumn & lngPeriod.ToString & "_end"))) Then
                    If (dtDate >= dtTable.Rows(0)(strPeriodsColumn & lngPeriod.ToString & "_start")) And _
                        (dtDate <= dtTable.Rows(0)(strPeriodsColumn & lngPeriod.ToString & "_end")) Then
                        Return lngPeriod
                    End If
                End If
            Next
            Return -1
        Catch ex As Exception
            Throw ex
        Finally
            ' The connection is closed whether a period was found, none matched, or the query
            ' failed.
            oData.DisConnect()
            oData = Nothing
        End Try

    End Function

    Public Overrides Sub Save()
        'Cannot write a journal entry for a date that is OUTSIDE the current + last financial years
        If JournalPeriod = -1 Then
            ' A period of -1 comes from the JournalDate setter when the date matched no current or
            ' prior period, so the journal is rejected before anything is written.
            Throw New Exception("The Journal Entry has a date of " & dtJournalDate.ToString("dd MMM yyyy") & " which is out of the acceptable range for journal entries. Journals may only be posted in the current and prior financial years (between " & GetAcceptableJournalDateRange() & " ).")
        End If

        MyBase.Save()
    End Sub

    ''' <summary>
    ''' Builds the date range quoted in the Save error, from the first prior period's start to the
    ''' twelfth current period's end.
    ''' </summary>
    Private Function GetAcceptableJournalDateRange() As String

        Dim dtTable As DataTable = (New CData(ConnectionString)).GetDataTable("SELECT TOP 1 prior1_start, per12_end FROM company_dim")
        Dim dtStart As DateTime = dtTable.Rows(0)("prior1_start")
        Dim dtEnd As DateTime = dtTable.Rows(0)("per12_end")
        'If the import has come from ACCOSYSW then we will have the dates, from ACCOSYSD (Cloud) we don't
        If dtStart <= #1/1/1900# Then
            dtStart = dtEnd.AddYears(-2).AddDays(1)
        End If
        Return dtStart.ToString("dd MMM yyyy") & " and " & dtEnd.ToString("dd MMM yyyy")

    End Function

End Class
