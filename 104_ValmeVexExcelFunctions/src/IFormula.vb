'''<summary>
'''A formula to be written into a cell: its function name, target cell and parameters.
'''</summary>
Public Interface IFormula
    Property Name As String
    Property Cell As String
    Property Parameters As IDictionary(Of FormulaParameters, String)
End Interface
