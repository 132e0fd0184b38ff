''' <summary>
''' Declares a holder for company and period settings, plus three exception types. The null-value
''' and license exceptions override Message so that the text comes from StringResourceTable each
''' time it is read. The null-value exception formats its message with the property name, row number
''' and data object name, in that order.
''' </summary>
Friend Class FinancialSettings
    Public Property Company As String
    Public Property CompanyName As String
    Public Property CurrentYear As String
    Public Property CurrentPeriod As String

End Class

Friend Class DrillDownException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

Friend Class NullDataObjectValueException
    Inherits Exception
    Dim mstrFinancialDataObjectName As String
    Dim mintRowNumber As Integer
    Dim mstrPropertyName As String

    ''' <summary>
    ''' No message is passed to the base Exception; Message below supplies the text instead.
    ''' </summary>
    Sub New(ByVal financialDataObjectName As String, ByVal rowNumber As Integer, ByVal propertyName As String)
        mstrFinancialDataObjectName = financialDataObjectName
        mintRowNumber = rowNumber
        mstrPropertyName = propertyName
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return StringResourceTable.GetStringByResourceID("ERR_DATA_NULLVALUE_IN_DATAOBJECT_COLUMN", mstrPropertyName, mintRowNumber, mstrFinancialDataObjectName)
        End Get
    End Property
End Class

Friend Class ReportDesignerNotLicensedException
    Inherits Exception

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The localized text is looked up on every read, so it follows the resource table rather than
    ''' being fixed when the exception is constructed.
    ''' </summary>
    Public Overrides ReadOnly Property Message As String
        Get
            Return StringResourceTable.GetStringByResourceID("ERR_REPORT_DESIGNER_NOT_LICENSED")
        End Get
    End Property
End Class
