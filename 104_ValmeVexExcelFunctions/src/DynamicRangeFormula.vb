'''<summary>
'''Represents a formula to be written into the sheet.
'''</summary>
Public Class DynamicRangeFormula
    Implements IFormula
    Public Property Name As String Implements IFormula.Name
    Public Property Cell As String Implements IFormula.Cell

    ''' <summary>
    ''' The formula parameters as written into the cell.
    ''' </summary>
    ''' <remarks>
    ''' Key: Parameters
    ''' </remarks>
    ''' <value>A dictionary of parameters</value>
    ''' <returns>
    ''' A dictionary of parameters
    ''' </returns>
    Public Property Parameters As IDictionary(Of FormulaParameters, String) Implements IFormula.Parameters

    ''' <summary>
    ''' Both default constructors seed ExcludeZeroRows with "0" and AccountRule with "" so
    ''' ToString finds those keys. DynamicRange and AccountNumberColumn must still be added
    ''' before ToString, or the dictionary indexer throws KeyNotFoundException.
    ''' </summary>
    Public Sub New()
        Name = String.Empty
        Cell = String.Empty
        Parameters = New Dictionary(Of FormulaParameters, String)
        Parameters.Add(FormulaParameters.ExcludeZeroRows, "0")
        Parameters.Add(FormulaParameters.AccountRule, "")
    End Sub

    Public Sub New(_name As String)
        Name = _name
        Cell = String.Empty
        Parameters = New Dictionary(Of FormulaParameters, String)
        Parameters.Add(FormulaParameters.ExcludeZeroRows, "0")
        Parameters.Add(FormulaParameters.AccountRule, "")
    End Sub

    Public Sub New(_name As String, _parameters As IDictionary(Of FormulaParameters, String))
        Name = _name
        Cell = String.Empty
        ' The given dictionary is stored as is, not copied, so later edits by the caller show
        ' up here. It must hold all four keys that ToString reads.
        Parameters = _parameters
    End Sub

    Overrides Function ToString() As String
        ' Values are inserted raw, with no quoting or escaping. For example, Name "F" with
        ' values A1:B5, C, "" and 0 gives "=F(A1:B5,C,,0)".
        Return String.Format("={0}({1},{2},{3},{4})", _
                             Name, _
                             Parameters(FormulaParameters.DynamicRange), _
                             Parameters(FormulaParameters.AccountNumberColumn), _
                             Parameters(FormulaParameters.AccountRule), _
                             Parameters(FormulaParameters.ExcludeZeroRows))

    End Function


End Class
