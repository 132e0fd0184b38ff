Friend Module AttributeUtilities
    Public Enum FormulaType
        ReEvaluate = 1
        DelayedWrite = 2
    End Enum

    ''' <summary>
    ''' Each list is filled on first request and then reused, so assemblies loaded later are never
    ''' scanned. Callers get the cached instance, so changing the returned list changes every later
    ''' result.
    ''' </summary>
    Private _refreshFormulaNames As List(Of String)
    Private _writeFormualNames As List(Of String)
    Private _masterDetailBlockFormulaNames As List(Of String)

    Friend Function GetReEvaluateFormulaNames() As List(Of String)

        If _refreshFormulaNames Is Nothing Then
            _refreshFormulaNames = GetAttributeFormulaName(
            GetType(ReEvaluateFunctionAttribute)
            )
        End If
        Return _refreshFormulaNames
    End Function

    Friend Function GetDelayedWriteFormulaNames() As List(Of String)

        If _writeFormualNames Is Nothing Then
            _writeFormualNames = GetAttributeFormulaName(
                GetType(DelayedWriteFunctionAttribute)
            )

        End If
        Return _writeFormualNames
    End Function

    Friend Function GetMasterDetailBlockFormulaNames() As List(Of String)

        If _masterDetailBlockFormulaNames Is Nothing Then
            _masterDetailBlockFormulaNames = GetAttributeFormulaName(
                GetType(GLMasterDetailBlockFunctionAttribute)
            )
        End If
        Return _masterDetailBlockFormulaNames
    End Function

    ''' <summary>
    ''' This scans every type that can be loaded in every loaded assembly. It keeps only public
    ''' static methods declared directly on types whose immediate base type is
    ''' FinancialReportingBase, so deeper subclasses are skipped.
    ''' </summary>
    Private Function GetAttributeFormulaName(ByVal paramType As Type) As List(Of String)
        Dim lstReturn As New List(Of String)
        Dim assembles As Reflection.Assembly() = AppDomain.CurrentDomain.GetAssemblies()

        For Each ass In assembles

            For Each typ In GetLoadableTypes(ass)
                If Not typ.BaseType Is Nothing AndAlso typ.BaseType Is GetType(FinancialReportingBase) Then
                    For Each method In typ.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.DeclaredOnly)
                        Dim attributes As Object()
                        ' Check Excel Function and Method name usage
                        attributes = method.GetCustomAttributes(GetType(ExcelDna.Integration.ExcelFunctionAttribute), False)
                        ' A non-zero Length converts to True. A method must carry
                        ' ExcelFunctionAttribute before the requested attribute is checked.
                        If Not attributes Is Nothing AndAlso attributes.Length Then
                            ' detect the requested attribute
                            attributes = method.GetCustomAttributes(paramType, False)
                            If Not attributes Is Nothing AndAlso attributes.Length Then
                                lstReturn.Add(method.Name)
                            End If
                        End If
                    Next
                End If
            Next

        Next
        ' Distinct removes repeated names, such as overloads or the same method name in several
        ' classes.
        Return lstReturn.Distinct.ToList
    End Function

    ''' <summary>
    ''' The types of the assembly that can be loaded. A type whose dependency cannot be loaded is
    ''' left out, so one such type does not stop a scan of every loaded assembly.
    ''' </summary>
    Friend Function GetLoadableTypes(ByVal ass As Reflection.Assembly) As IEnumerable(Of Type)
        Try
            Return ass.GetTypes()
        Catch ex As Reflection.ReflectionTypeLoadException
            Return ex.Types.Where(Function(typ) typ IsNot Nothing)
        End Try
    End Function


End Module
