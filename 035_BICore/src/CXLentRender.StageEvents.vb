' Declares the events of a report render, most of them in pairs whose names mark the start and end
' of a step, such as Calculating and Calculated. Under Visual Basic rules only this class can
' raise them with RaiseEvent, while listeners subscribe through AddHandler or WithEvents and
' Handles. Each event's signature comes from the matching handler delegate type nested in the
' class.
Partial Friend Class CXLentRender
    Public Event ActivatingReport As CXLentRender.ActivatingReportEventHandler
    Public Event Complete As CXLentRender.CompleteEventHandler
    Public Event Cancelling As CXLentRender.CancellingEventHandler
    Public Event Cancelled As CXLentRender.CancelledEventHandler
    ''' <summary>
    ''' Error is a reserved word in Visual Basic, so the brackets are needed to declare an event by
    ''' that name.
    ''' </summary>
    Public Event [Error] As CXLentRender.ErrorEventHandler
    Public Event WritingBookSummary As CXLentRender.WritingBookSummaryEventHandler
    Public Event BookSummaryWritten As CXLentRender.BookSummaryWrittenEventHandler
    Public Event SettingExcelProps As CXLentRender.SettingExcelPropsEventHandler
    Public Event SetExcelProps As CXLentRender.SetExcelPropsEventHandler
    Public Event SetWorkbookProps As CXLentRender.SetWorkbookPropsEventHandler
    Public Event WritingParameterSheet As CXLentRender.WritingParameterSheetEventHandler
    Public Event ParameterSheetWritten As CXLentRender.ParameterSheetWrittenEventHandler
    Public Event BookClosed As CXLentRender.BookClosedEventHandler
    Public Event ClosingBook As CXLentRender.ClosingBookEventHandler
    Public Event GeneratingOutputFile As CXLentRender.GeneratingOutputFileEventHandler
    Public Event OutputFileGenerated As CXLentRender.OutputFileGeneratedEventHandler
    Public Event RunningPostMacros As CXLentRender.RunningPostMacrosEventHandler
    Public Event PostMacrosRun As CXLentRender.PostMacrosRunEventHandler
    Public Event RunningPostAddins As CXLentRender.RunningPostAddinsEventHandler
    Public Event PostAddinsRun As CXLentRender.PostAddinsRunEventHandler
    Public Event Calculating As CXLentRender.CalculatingEventHandler
    Public Event Calculated As CXLentRender.CalculatedEventHandler

    ''' <summary>
    ''' The order of event declarations has no effect on when each event is raised.
    ''' </summary>
    Public Event NamingRanges As CXLentRender.NamingRangesEventHandler
    Public Event RangesNamed As CXLentRender.RangesNamedEventHandler

End Class
