' Resolves reporting-tree units from paths such as TreeName>Unit>SubUnit, and decides which
' accounts or in-memory report table rows each unit covers. A tree is fetched once through the
' tree manager and flattened into a dictionary from upper-cased unit path to the entities at that
' path. That dictionary is cached by upper-cased tree name, and each resolved unit is cached again
' by the exact path text. Account matching walks a unit and all its descendants, applying each
' entity's match rule and company code. Row matching turns business rules made of dimension=value
' parts into table filters, and the path-based and rule-based variants cache their row numbers in
' the workbook's memory store. Only ClearCaches empties the two shared caches here, so a changed
' tree is not reloaded until it runs.
Option Infer Off

Imports System.Collections.Generic
Imports System.Text
Imports Evdavia.NET.ReportTree.Data
Imports Evdavia.NET.ReportTreeInterfaces
Imports ValmeVex.Diagnostics
Imports ValmeVex.Data
Imports ValmeVex.Data.MemoryDB
Friend Class ReportingTreeUnitMatcher

    ''' <summary>
    ''' Caches all the Report Trees found in the connected trees directory.
    ''' </summary>
    Private Shared mdictTreesWithPaths As New Dictionary(Of String, Dictionary(Of String, List(Of ReportTreeEntity)))

    ''' <summary>
    ''' Maps the exact path text passed to GetReportTreeUnitByPath, case and spacing included, to
    ''' the first unit found at that path.
    ''' </summary>
    Private Shared mdictUnitByPathCache As New Dictionary(Of String, ReportTreeEntity)

    ''' <summary>
    ''' Returns the path with a trailing backslash added when one is missing, so "Trees" and
    ''' "Trees\" both give "Trees\". Null or empty input comes back unchanged.
    ''' </summary>
    Private Shared Function WrapPath(ByVal path As String) As String
        If String.IsNullOrEmpty(path) Then
            Return path
        Else
            Dim retPath As String = path
            If Not retPath.EndsWith("\") Then
                retPath &= "\"
            End If
            Return retPath
        End If
    End Function

    ''' <summary>
    ''' Empties both shared caches, so the next lookup fetches the tree again and rebuilds its path
    ''' dictionary. The row-number caches held in the workbook memory store are not touched here.
    ''' </summary>
    Friend Shared Sub ClearCaches()
        If mdictTreesWithPaths IsNot Nothing Then
            mdictTreesWithPaths.Clear()
        End If

        If mdictUnitByPathCache IsNot Nothing Then
            mdictUnitByPathCache.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Throws with a resource message when the manager reports the tree missing. Otherwise it
    ''' fetches the tree, and it builds the path dictionary only if no entry exists under the
    ''' upper-cased name, so the tree is still fetched when it is already cached.
    ''' </summary>
    Private Shared Sub LoadReportingTree(ByVal treeName As String)
        Dim manager As Evdavia.NET.ReportTreeInterfaces.ReportTreeManager = GetReportingTreeManager()

        Dim rTreeExists As Boolean = manager.DoesTreeExist(treeName)
        If Not rTreeExists Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREE_NOTFOUND_DOESNT_EXIST", treeName))
        End If

        Dim rTree As ReportTreeEntity = manager.GetExistingReportingTree(treeName)

        Dim keyForCache As String = treeName.ToUpper

        If Not mdictTreesWithPaths.ContainsKey(keyForCache) Then
            Dim unitPathsDict As Dictionary(Of String, List(Of ReportTreeEntity)) = BuildReportTreeUnitPathDictionary(rTree)
            mdictTreesWithPaths.Add(keyForCache, unitPathsDict)
        End If
    End Sub

    ''' <summary>
    ''' Flattens a tree into upper-cased paths of names joined by "&gt;", leaving out the topmost
    ''' ancestor's name. For a root Tree with child Sales and grandchild East, East yields East,
    ''' Sales, Tree; reversing gives Tree, Sales, East, and dropping the first part gives
    ''' "SALES&gt;EAST". The root itself yields the empty key. Sibling units with equal names share
    ''' a key and are listed in pre-order.
    ''' </summary>
    Private Shared Function BuildReportTreeUnitPathDictionary(ByVal rootUnit As ReportTreeEntity) As Dictionary(Of String, List(Of ReportTreeEntity))
        Dim sb As New StringBuilder
        Dim pathParts As New List(Of String)

        Dim pathIEntity As IEntityObject
        Dim tentativePath As String = ""

        Dim retDict As New Dictionary(Of String, List(Of ReportTreeEntity))

        Dim entities As List(Of ReportTreeEntity) = GetAllReportingTreeEntities(rootUnit)

        For Each node As ReportTreeEntity In entities
            pathParts.Clear()
            pathParts.Add(node.Name)
            pathIEntity = node.Parent
            Do While pathIEntity IsNot Nothing
                pathParts.Add(pathIEntity.Name)
                pathIEntity = pathIEntity.Parent
            Loop
            ' The list always holds at least the node itself, so reversing puts the topmost
            ' ancestor first and RemoveAt(0) always has an item to drop.
            pathParts.Reverse()
            pathParts.RemoveAt(0)

            tentativePath = String.Join(">", pathParts.ToArray())
            ' Upper-casing makes lookups ignore case, because GetReportTreeUnitByPath upper-cases
            ' the requested path the same way.
            tentativePath = If(Not String.IsNullOrEmpty(tentativePath), tentativePath.ToUpper(), tentativePath)

            If retDict.ContainsKey(tentativePath) Then
                retDict(tentativePath).Add(node)
            Else
                retDict.Add(tentativePath, New ReportTreeEntity() {node}.ToList())
            End If
        Next

        Return retDict
    End Function

    ''' <summary>
    ''' Returns the start entity followed by all of its descendants in depth-first pre-order. Every
    ''' child is expected to be a ReportTreeEntity, because the implicit conversion from
    ''' IEntityObject throws InvalidCastException otherwise.
    ''' </summary>
    Private Shared Function GetAllReportingTreeEntities(ByVal startingFrom As ReportTreeEntity) As List(Of ReportTreeEntity)
        Dim entities As New List(Of ReportTreeEntity)
        entities.Add(startingFrom)
        If startingFrom.Children IsNot Nothing Then
            For Each child As IEntityObject In startingFrom.Children
                Dim childEntity As ReportTreeEntity = child
                entities.AddRange(GetAllReportingTreeEntities(childEntity))
            Next
        End If
        Return entities
    End Function
#Region "Reporting Tree Unit Matching Functionality"

    Friend Shared Function GetAccountsMatchingReportingUnit(ByVal unit As ReportTreeEntity, ByVal accounts As List(Of Account)) As List(Of Account)
        Dim containsMatches As Boolean = False
        Dim retAccounts As New List(Of Account)

        Dim allUnitEntities As List(Of ReportTreeEntity) = GetAllReportingTreeEntities(unit)

        Dim reportDBRef As Database = FinancialReportingBase.ReportDB

        If unit.MatchRule Is Nothing Then
            Return retAccounts
        End If

        Dim summationMatchRuleStr As String = unit.MatchRule.MatchRuleString
        Dim unitCompany As String = unit.CompanyCode
        Dim wbMemstoreRef As MemStore = ThisAddIn.CurrentWBMemStore

        For Each acct As Account In accounts
            ' This flag is reset for each account. A True ends the entity loop, so each entity
            ' starts from False, and entities without a match rule leave it False.
            containsMatches = False
            For Each tlEnt As ReportTreeEntity In allUnitEntities
                If tlEnt.MatchRule IsNot Nothing Then
                    containsMatches = tlEnt.MatchRule.IsMatch(acct.AccountNumber)
                End If

                If containsMatches AndAlso acct.Company IsNot Nothing AndAlso _
          Not String.IsNullOrEmpty(tlEnt.CompanyCode) AndAlso Not String.IsNullOrEmpty(acct.Company) Then
                    ' The comparison with @ANY ignores case, and a match turns off the company
                    ' check for that entity.
                    If Not (String.Compare(tlEnt.CompanyCode, "@ANY", True) = 0) Then
                        If Not (String.Compare(acct.Company, tlEnt.CompanyCode, True) = 0) Then
                            containsMatches = False
                        End If
                    End If
                End If

                If containsMatches Then
                    retAccounts.Add(acct)
                    ' Stopping at the first matching entity adds the account only once.
                    Exit For
                End If
            Next
        Next

        Return retAccounts
    End Function

    ''' <summary>
    ''' Resolves the path to its unit, then returns the distinct table rows matched by that unit's
    ''' business rules.
    ''' </summary>
    Friend Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnitPath(ByVal reportTreeUnitPath As String, ByVal tableName As String, ByVal companyColumn As String, ByVal keyColumn As String, ByVal valueColumn As String) As Integer()
        Dim unit As ReportTreeEntity = GetReportTreeUnitByPath(reportTreeUnitPath)
        Return GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnit(unit, tableName, companyColumn, keyColumn, valueColumn)
    End Function

    ''' <summary>
    ''' Each entity in the unit's subtree with a business rule such as "Dept=10;Region=N" is split
    ''' on ";". Every part with exactly one "=" becomes its own filter, so parts and entities are
    ''' combined as a union, not an intersection. The dimension name is trimmed, but the value text
    ''' is passed unchanged to the configuration, which expands it into the matching dimension
    ''' values. Results are not cached.
    ''' </summary>
    Friend Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnit(ByVal unit As ReportTreeEntity, ByVal tableName As String, ByVal companyColumn As String, ByVal keyColumn As String, ByVal valueColumn As String) As Integer()
        Dim db As Database = FinancialReportingBase.ReportDB
        Dim allUnitEntities As List(Of ReportTreeEntity) = GetAllReportingTreeEntities(unit)
        Dim allMatchingRows As New List(Of Integer)

        Dim keyColumns As New List(Of String)
        Dim valueColumns As New List(Of String)
        Dim table As Data.MemoryDB.ITable = db.GetTable(tableName)
        keyColumns.Add(keyColumn)
        keyColumns.Add(valueColumn)

        valueColumns.Add(keyColumn)
        valueColumns.Add(valueColumn)
        valueColumns.Add(companyColumn)

        For Each treeEntity As ReportTreeEntity In allUnitEntities
            If String.IsNullOrEmpty(treeEntity.BusinessRule) Then
                Continue For
            End If

            Dim ruleParts() As String = treeEntity.BusinessRule.Split(New String() {";"}, StringSplitOptions.None)
            If ruleParts Is Nothing Then
                Continue For
            End If

            For Each singleDimRule As String In ruleParts
                If String.IsNullOrEmpty(singleDimRule) Then
                    Continue For
                End If

                If Not singleDimRule.Contains("=") Then
                    Continue For
                End If

                Dim selectFromList As New List(Of String)
                Dim whereClause As New List(Of Object())
                Dim selDimPair() As String = singleDimRule.Split(New String() {"="}, StringSplitOptions.None)
                If selDimPair Is Nothing Then Continue For
                If selDimPair.Length <> 2 Then Continue For

                Dim dimension As String = selDimPair(0).Trim()
                Dim strValue As String = selDimPair(1)

                Dim cfg As IReportingTreeConfiguration = ThisAddIn.GetReportingTreesConfiguration()
                Dim valuesMatching() As Object = cfg.GetDimensionValuesMatchingRule(dimension, strValue)
                ' The where entries are built in the same order as the selected columns. The
                ' dimension name pairs with keyColumn, the matched values with valueColumn, and
                ' the company code, when added, with companyColumn.
                whereClause.Add(New Object() {dimension})
                whereClause.Add(valuesMatching)

                selectFromList = keyColumns

                If whereClause.Count = 0 OrElse selectFromList.Count = 0 Then Continue For

                ' A company code that is neither blank nor @ANY adds a company filter and switches
                ' to the three-column selection.
                If Not String.IsNullOrEmpty(treeEntity.CompanyCode) AndAlso Not (String.Compare(treeEntity.CompanyCode, "@ANY", True) = 0) Then
                    whereClause.Add(New Object() {treeEntity.CompanyCode})
                    selectFromList = valueColumns
                End If

                Dim theseRows As List(Of Integer) = table.FilterAndGetRowNumbersList(selectFromList.ToArray, whereClause.ToArray)
                allMatchingRows.AddRange(theseRows)
            Next
        Next

        ' Rows matched by several parts or entities are reported only once.
        Return allMatchingRows.Distinct.ToArray
    End Function

    ''' <summary>
    ''' Resolves the path to its unit and passes both on, because the path text becomes part of the
    ''' row cache key.
    ''' </summary>
    Friend Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnitPath2(ByVal reportTreeUnitPath As String, ByVal tableName As String, ByVal companyColumn As String, ByVal keyColumns() As String, ByVal valueColumns() As String) As Integer()
        Dim unit As ReportTreeEntity = GetReportTreeUnitByPath(reportTreeUnitPath)
        Return GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnit2(reportTreeUnitPath, unit, tableName, companyColumn, keyColumns, valueColumns)
    End Function

    ''' <summary>
    ''' Builds a map from dimension name to matching values out of a rule such as
    ''' "Dept=10;Dept=20;Region=N". Each part with exactly one "=" and a non-blank trimmed dimension
    ''' adds the configuration's matches for its value text, so Dept gathers the values for both 10
    ''' and 20. Dimension keys are compared case-sensitively. Empty parts, parts without "=" and
    ''' parts with two or more "=" are skipped.
    ''' </summary>
    Private Shared Function GetDimensionAndValuesDictionary(ByVal dimensionRule As String) As Dictionary(Of String, List(Of Object))
        Dim dimensionsAndValues As New Dictionary(Of String, List(Of Object))
        Dim refConfig As IReportingTreeConfiguration = ThisAddIn.GetReportingTreesConfiguration()
        Dim parts() As String = dimensionRule.Split(New String() {";"}, StringSplitOptions.None)
        If parts Is Nothing Then Return dimensionsAndValues
        For Each valuePair As String In parts
            If String.IsNullOrEmpty(valuePair) Then Continue For
            If Not valuePair.Contains("=") Then Continue For
            Dim partDimension() As String = valuePair.Split(New String() {"="}, StringSplitOptions.None)
            If partDimension Is Nothing Then Continue For
            If partDimension.Length <> 2 Then Continue For

            Dim dimension As String = partDimension(0).Trim()
            Dim value As String = partDimension(1)

            If dimension <> "" Then
                Dim valuesMatching() As Object = refConfig.GetDimensionValuesMatchingRule(dimension, value)
                If Not dimensionsAndValues.ContainsKey(dimension) Then dimensionsAndValues.Add(dimension, New List(Of Object))
                dimensionsAndValues(dimension).AddRange(valuesMatching)
            End If
        Next

        Return dimensionsAndValues
    End Function

    ''' <summary>
    ''' Returns the distinct row numbers matched by the business rules of the unit and its
    ''' descendants. Within one entity, a row must match every dimension of the rule; across
    ''' entities, the results are united. keyColumns and valueColumns are used as pairs by index, so
    ''' valueColumns needs at least as many items as keyColumns.
    ''' </summary>
    Friend Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnit2(
    ByVal reportTreeUnitPath As String,
    ByVal unit As ReportTreeEntity,
    ByVal tableName As String,
    ByVal companyColumn As String,
    ByVal keyColumns() As String,
    ByVal valueColumns() As String) As Integer()
        Dim db As Database = FinancialReportingBase.ReportDB
        Dim allMatchingRows As List(Of Integer) = Nothing
        Dim allMatchingRowsArray(-1) As Integer
        Dim wbMemStore As MemStore = FinancialReportingBase.GetWBMemStore(True)
        ' The key joins the database instance id, the unit path, the table name and the key column
        ' names. companyColumn and valueColumns are not part of it, so calls that differ only in
        ' those share one cached result.
        Dim guid As String = db.InstanceId & "|" & reportTreeUnitPath & "|" & tableName & "|" & String.Join("|", keyColumns)
        If wbMemStore.ReportingTreeDimensionalUnitMatchingRowsCache.GetEntry(guid, allMatchingRows) Then
            ' A cache hit returns a new array built from the cached list.
            allMatchingRowsArray = allMatchingRows.ToArray
        Else
            allMatchingRows = New List(Of Integer)
            Dim allUnitEntities As List(Of ReportTreeEntity) = GetAllReportingTreeEntities(unit)
            Dim table As Data.MemoryDB.ITable = db.GetTable(tableName)
            For Each treeEntity As ReportTreeEntity In allUnitEntities
                Dim bizRuleString As String = treeEntity.BusinessRule
                If String.IsNullOrEmpty(bizRuleString) Then
                    Continue For
                End If
                Dim rulePartMatches As New List(Of Integer)
                Dim rowsToKeep As New HashSet(Of Integer)
                Dim firstPass As Boolean = True
                Dim dimsAndValues As Dictionary(Of String, List(Of Object)) = GetDimensionAndValuesDictionary(treeEntity.BusinessRule)
                If dimsAndValues.Keys.Count = 0 Then
                    Continue For
                End If

                For Each dimension As String In dimsAndValues.Keys
                    Dim rowsMatchingDimValue As New List(Of Integer)
                    'we match row combinations corresponding with combination for each key or value columns defined in rule to add.
                    For con As Integer = 0 To keyColumns.Length - 1
                        Dim kcon As String = keyColumns(con)
                        Dim vcon As String = valueColumns(con)
                        Dim selectFromList As New List(Of String)
                        Dim selectFromListWhenCompanySpecified As New List(Of String)
                        Dim selectWhichList As New List(Of String)
                        Dim whereClause As New List(Of Object())
                        selectFromList.Add(kcon)
                        selectFromList.Add(vcon)
                        selectFromListWhenCompanySpecified.Add(kcon)
                        selectFromListWhenCompanySpecified.Add(vcon)
                        selectFromListWhenCompanySpecified.Add(companyColumn)
                        ' Distinct removes values that repeat when one dimension appears in
                        ' several rule parts.
                        Dim valuesMatching As Object() = dimsAndValues(dimension).Distinct.ToArray
                        whereClause.Add(New Object() {dimension})
                        whereClause.Add(valuesMatching)
                        selectWhichList = selectFromList
                        If whereClause.Count = 0 OrElse selectFromList.Count = 0 Then Continue For
                        ' As in the single-column version, a blank or @ANY company code selects
                        ' without the company column.
                        If Not String.IsNullOrEmpty(treeEntity.CompanyCode) AndAlso Not (String.Compare(treeEntity.CompanyCode, "@ANY", True) = 0) Then
                            whereClause.Add(New Object() {treeEntity.CompanyCode})
                            selectWhichList = selectFromListWhenCompanySpecified
                        End If
                        Dim theseRows As List(Of Integer) = table.FilterAndGetRowNumbersList(selectWhichList.ToArray, whereClause.ToArray)
                        rowsMatchingDimValue.AddRange(theseRows)
                    Next
                    'we gather all matching rows for all columns and if first pass, we add them to the rulepartmatches list.
                    'if subsequent pass we intersect the results with those of the first pass so as to allow including (i.e. adding),
                    'but also excluding values. In order to do so, we remove items for the sum
                    'if they aren't part of the subset also present in the current pass.
                    If firstPass Then
                        For Each m As Integer In rowsMatchingDimValue
                            rowsToKeep.Add(m)
                            rulePartMatches.Add(m)
                        Next
                        firstPass = False
                    Else
                        ' If a later dimension matches no rows, the intersection is empty. The
                        ' entity then contributes nothing, and its remaining dimensions are
                        ' skipped.
                        If rowsMatchingDimValue.Count = 0 Then
                            rowsToKeep.Clear()
                            rulePartMatches.Clear()
                            Exit For
                        Else
                            ' Keeps only the rows kept so far. For example, Dept rows 1, 2, 3
                            ' followed by Region rows 2, 3, 5 leave 2 and 3, and rowsToKeep is
                            ' rebuilt from that result for the next dimension.
                            rulePartMatches.Clear()
                            For Each tempIndex As Integer In rowsMatchingDimValue
                                If rowsToKeep.Contains(tempIndex) Then
                                    rulePartMatches.Add(tempIndex)
                                End If
                            Next
                            rowsToKeep.Clear()
                            For Each m As Integer In rulePartMatches
                                rowsToKeep.Add(m)
                            Next
                        End If
                    End If
                Next
                ' Each entity's intersection is added to the union. Duplicates, including those
                ' from several column pairs on the first pass, are removed below.
                allMatchingRows.AddRange(rulePartMatches)
            Next
            allMatchingRows = allMatchingRows.Distinct.ToList
            allMatchingRowsArray = allMatchingRows.ToArray
            ' The result is cached even when it is empty, so a unit whose rules match nothing is
            ' not recomputed.
            wbMemStore.ReportingTreeDimensionalUnitMatchingRowsCache.AddEntry(guid, allMatchingRows)
        End If
        Return allMatchingRowsArray
    End Function

    ''' <summary>
    ''' Applies one dimension rule directly, with no tree unit and no company filter. It uses the
    ''' same union over column pairs within a dimension and intersection across dimensions as the
    ''' unit-based version. Results go to a separate memory-store cache, keyed by database instance
    ''' id, rule text, table name and key column names.
    ''' </summary>
    Friend Shared Function GetTableRowsMatchingMultiDimensionRule(
        ByVal dimensionRule As String, ByVal tableName As String,
        ByVal companyColumn As String, ByVal keyColumns() As String,
        ByVal valueColumns() As String) As Integer()
        Dim wbMemStore As MemStore = FinancialReportingBase.GetWBMemStore(True)
        Dim allMatchingRows As List(Of Integer) = Nothing
        Dim allMatchingRowsArray(-1) As Integer
        Dim guid As String = FinancialReportingBase.ReportDB.InstanceId & "|" & dimensionRule & "|" & tableName & "|" & String.Join("|", keyColumns)
        If wbMemStore.DimensionalRuleMatchingRowsCache.GetEntry(guid, allMatchingRows) Then
            allMatchingRowsArray = allMatchingRows.ToArray
        Else
            allMatchingRows = New List(Of Integer)
            Dim dimensionsAndValues As Dictionary(Of String, List(Of Object)) = GetDimensionAndValuesDictionary(dimensionRule)
            ' A rule with no usable dimension=value part caches and returns an empty array without
            ' touching the table.
            If dimensionsAndValues.Keys.Count = 0 Then
                wbMemStore.DimensionalRuleMatchingRowsCache.AddEntry(guid, allMatchingRows)
                allMatchingRowsArray = allMatchingRows.ToArray
            Else
                Dim table As Data.MemoryDB.ITable = FinancialReportingBase.ReportDB.GetTable(tableName)
                Dim rowsMatchingDims As New List(Of Integer)
                Dim rowsToKeep As New HashSet(Of Integer)
                Dim firstPass As Boolean = True
                For Each dimension As String In dimensionsAndValues.Keys
                    Dim rowsMatchingDimValue As New List(Of Integer)
                    'we match row combinations corresponding with combination for each key or value columns defined in rule to add.
                    For con As Integer = 0 To keyColumns.Length - 1
                        Dim selectFromList As New List(Of String)
                        Dim whereClause As New List(Of Object())
                        Dim kcon As String = keyColumns(con)
                        Dim vcon As String = valueColumns(con)
                        selectFromList.Add(kcon)
                        selectFromList.Add(vcon)
                        Dim valuesMatching As Object() = dimensionsAndValues(dimension).Distinct.ToArray
                        whereClause.Add(New Object() {dimension})
                        whereClause.Add(valuesMatching)
                        If whereClause.Count <> 0 AndAlso selectFromList.Count <> 0 Then
                            rowsMatchingDimValue.AddRange(table.FilterAndGetRowNumbersList(selectFromList.ToArray, whereClause.ToArray))
                        End If
                    Next
                    'we gather all matching rows for all columns and if first pass, we add them to the rulepartmatches list.
                    'if subsequent pass we intersect the results with those of the first pass so as to allow including (i.e. adding),
                    'but also excluding values. In order to do so, we remove items for the sum
                    'if they aren't part of the subset also present in the current pass.
                    If firstPass Then
                        For Each m As Integer In rowsMatchingDimValue
                            rowsToKeep.Add(m)
                            rowsMatchingDims.Add(m)
                        Next
                        firstPass = False
                    Else
                        ' As in the unit-based version, a later dimension with no rows leaves no
                        ' rows at all.
                        If rowsMatchingDimValue.Count = 0 Then
                            rowsToKeep.Clear()
                            rowsMatchingDims.Clear()
                            Exit For
                        Else
                            rowsMatchingDims.Clear()
                            For Each tempIndex As Integer In rowsMatchingDimValue
                                If rowsToKeep.Contains(tempIndex) Then
                                    rowsMatchingDims.Add(tempIndex)
                                End If
                            Next
                            rowsToKeep.Clear()
                            For Each m As Integer In rowsMatchingDims
                                rowsToKeep.Add(m)
                            Next
                        End If
                    End If
                Next
                allMatchingRows.AddRange(rowsMatchingDims)
                allMatchingRows = allMatchingRows.Distinct.ToList
                allMatchingRowsArray = allMatchingRows.ToArray
                wbMemStore.DimensionalRuleMatchingRowsCache.AddEntry(guid, allMatchingRows)
            End If
        End If
        Return allMatchingRowsArray
    End Function

    Friend Shared Function IsAccountMatchForReportingUnit(ByVal unit As ReportTreeEntity, ByVal accountNumber As String, ByVal companyCode As String) As Boolean
        Dim containsMatch As Boolean = False
        Dim allUnitEntities As List(Of ReportTreeEntity) = GetAllReportingTreeEntities(unit)

        For Each tlEnt As ReportTreeEntity In allUnitEntities

            ' An entity without a match rule keeps the False left by the previous entity, since a
            ' True would already have ended the loop.
            If tlEnt.MatchRule IsNot Nothing Then
                containsMatch = tlEnt.MatchRule.IsMatch(accountNumber)
            End If

            If containsMatch AndAlso companyCode IsNot Nothing AndAlso _
                Not String.IsNullOrEmpty(tlEnt.CompanyCode) AndAlso Not String.IsNullOrEmpty(companyCode) Then
                If Not (String.Compare(tlEnt.CompanyCode, "@ANY", True) = 0) Then
                    If Not (String.Compare(companyCode, tlEnt.CompanyCode, True) = 0) Then
                        containsMatch = False
                    End If
                End If
            End If

            If containsMatch Then Exit For
        Next

        Return containsMatch
    End Function

    ''' <summary>
    ''' Resolves the full path, tree name first, then tests the account against that unit.
    ''' </summary>
    Friend Shared Function IsAccountMatchForReportingUnitPath(ByVal fullUnitPath As String, ByVal accountNumber As String, ByVal companyCode As String) As Boolean
        Dim unit As ReportTreeEntity = GetReportTreeUnitByPath(fullUnitPath)
        Return IsAccountMatchForReportingUnit(unit, accountNumber, companyCode)
    End Function

#End Region

#Region "Retrieval Functionality"


    ''' <summary>
    ''' Uses the workbook's configured trees directory when one is set; otherwise it builds the
    ''' manager from the current workbook itself. A new manager is created on each call.
    ''' </summary>
    Private Shared Function GetReportingTreeManager() As Evdavia.NET.ReportTreeInterfaces.ReportTreeManager
        Dim manager As Evdavia.NET.ReportTreeInterfaces.ReportTreeManager
        Dim path As String = GetReportingTreesPath()
        If Not String.IsNullOrEmpty(path) Then
            manager = New Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(path)
        Else
            manager = New Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(ThisAddIn.CurrentWorkbook)
        End If

        Return manager
    End Function

    ''' <summary>
    ''' Reads the trees path recorded for the current workbook. A null or empty result makes
    ''' GetReportingTreeManager fall back to the workbook.
    ''' </summary>
    Private Shared Function GetReportingTreesPath() As String
        Dim w As Object = ThisAddIn.CurrentWorkbook
        Dim workbookInfo As New ExcelFunctionsWorkbookInfo(w)
        Return workbookInfo.ReportingTreesPath
    End Function

    ''' <summary>
    ''' Returns the cached path dictionary for a tree, loading the tree on first use. Lookups ignore
    ''' case because both this key and the key in LoadReportingTree are upper-cased. A blank name
    ''' throws, and so does a load that leaves no entry.
    ''' </summary>
    Private Shared Function GetReportTreeUnitPathDictionary(ByVal reportTreeName As String) As Dictionary(Of String, List(Of ReportTreeEntity))
        Dim reportUnits As Dictionary(Of String, List(Of ReportTreeEntity)) = Nothing

        If String.IsNullOrEmpty(reportTreeName) Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREE_NOTFOUND_NAMEBLANK"))
        End If

        Dim keyInCacheString As String = reportTreeName.ToUpper()
        Dim found As Boolean = mdictTreesWithPaths.TryGetValue(keyInCacheString, reportUnits)

        If Not found Then
            ' loads the tree only if not already loaded.
            LoadReportingTree(reportTreeName)
            found = mdictTreesWithPaths.TryGetValue(keyInCacheString, reportUnits)
            If Not found Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREE_COULDNT_FIND_UNITPATHS", reportTreeName))
            End If
        End If

        Return reportUnits
    End Function

    ''' <summary>
    ''' Resolves "TreeName&gt;Unit&gt;SubUnit" to the first entity with that path.
    ''' "Main&gt;Sales&gt;East" looks up tree Main with key "SALES&gt;EAST", and "Main&gt;" gives
    ''' the empty key, which is the tree's root. Null, empty or whitespace input returns Nothing. A
    ''' path without "&gt;", a blank tree name or a path the tree does not contain throws.
    ''' </summary>
    Public Shared Function GetReportTreeUnitByPath(ByVal treeUnitPath As String) As ReportTreeEntity
        If String.IsNullOrEmpty(treeUnitPath) Then
            Return Nothing
        End If
        If treeUnitPath.Trim() = String.Empty Then
            Return Nothing
        End If

        Dim reportTreeUnit As ReportTreeEntity = Nothing
        ' The cache is keyed on the raw text, so "main>sales" and "Main>Sales" are stored
        ' separately even though they resolve to the same unit.
        If mdictUnitByPathCache.TryGetValue(treeUnitPath, reportTreeUnit) Then
            Return reportTreeUnit
        End If

        Dim reportUnits As List(Of ReportTreeEntity) = Nothing

        Dim parts() As String = treeUnitPath.Split(New String() {">"}, StringSplitOptions.None)
        If parts.Count <= 1 Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREEUNITPATH_INVALID_PATH", treeUnitPath))
        End If
        Dim reportTreeName As String = parts(0)
        ' Rejoins everything after the tree name, so unit names keep their order and their ">"
        ' separators.
        Dim strPath As String = String.Join(">", parts, 1, parts.Length - 1)

        If String.IsNullOrEmpty(reportTreeName) Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREEUNITPATH_REPORTTREENAMEBLANK"))
        End If

        Dim dictKey As String = strPath.ToUpper()
        Dim found As Boolean = GetReportTreeUnitPathDictionary(reportTreeName).TryGetValue(dictKey, reportUnits)
        If Not found Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREEUNITPATH_DOESNT_EXIST", strPath))
        End If

        If reportUnits Is Nothing Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREEUNITPATH_NULLUNITS_FOUND"))
        End If
        If reportUnits.Count = 0 Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_REPORT_TREEUNITPATH_ZEROUNITS_FOUND"))
        End If

        ' When several units share the path, the first one in pre-order wins.
        reportTreeUnit = reportUnits(0)
        ' This Add is reached only after the lookup above missed for this exact text.
        mdictUnitByPathCache.Add(treeUnitPath, reportTreeUnit)

        Return reportTreeUnit
    End Function

#End Region


End Class
