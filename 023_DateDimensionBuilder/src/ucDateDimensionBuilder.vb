' Collects the settings for a date dimension table and runs the generation when Generate is
' clicked. The constructor adds the start date, year count and drop-table controls. The table-name
' control exists only after DateDimTableName is assigned, so that property must be set before
' Generate, or the click ends in an error message. The Resize handler stacks the controls, and the
' click handler passes their values to ALDateDimGenerator.
Imports RALVORIX

Public Class ucDateDimensionBuilder

    ''' <summary>
    ''' Replaced in the constructor before being added to Controls, so this settings-based default
    ''' never appears.
    ''' </summary>
    Private mucFromDate As New ucALSelectDate("From Date (must be first day of a financial year)", "01 " & My.Settings.StartMonth.ToString & " " & My.Settings.StartYear.ToString)
    Private mucYears As New ucALEnterText("Number of Years", "5")
    Private mucDropTable As New ucALCheck("Drop and Recreate Dimension Table")
    Private mucTableName As ucALEnterText
    Private mchkOverwrite As ucALCheck
    Private mchkDeleteAllFirst As ucALCheck
    Public ConnectionString As String
    Private mstrDateDimTableName As String
    Private mblnSQLServerMode As Boolean

    Public Property DateDimTableName() As String
        Get
            Return mstrDateDimTableName
        End Get
        Set(ByVal value As String)
            mstrDateDimTableName = value
            ' Each assignment builds a fresh hidden, editable control holding the name; generation
            ' reads the name from this control, not from the field.
            mucTableName = New ucALEnterText("Date Dimension Table Name", mstrDateDimTableName)
            mucTableName.Editable = True
            mucTableName.Visible = False
            Me.Controls.Add(mucTableName)
        End Set
    End Property

    Public Property SQLServerMode() As Boolean
        Get
            Return mblnSQLServerMode
        End Get
        Set(ByVal value As Boolean)
            mblnSQLServerMode = value
        End Set
    End Property


    Public Sub New()
        InitializeComponent()

        ' Defaults to the first of January two years before the current year.
        mucFromDate = New ucALSelectDate("From Date (should be first day of a financial year)", "01 " & "January " & (Year(Now()) - 2).ToString)
        mucFromDate.Editable = True
        mucYears.Editable = True
        mucDropTable.MyValue = False
        mucDropTable.Visible = True
        Me.Controls.Add(mucFromDate)
        Me.Controls.Add(mucYears)
        Me.Controls.Add(mucDropTable)
    End Sub

    Private Sub ucDateDimensionBuilder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Stacks the controls top-down at x = 5 with a 10-pixel gap: with heights of 30 each, tops
        ' come out at 0, 40, 80 and 120.
        Dim lngYPosition As Long = 0
        Dim lngXPosition As Long = 5
        With mucFromDate
            .Top = lngYPosition
            lngYPosition += .Height + 10
            .Left = lngXPosition
        End With

        With mucYears
            .Top = lngYPosition
            lngYPosition += .Height + 10
            .Left = lngXPosition
        End With

        With mucDropTable
            .Top = lngYPosition
            lngYPosition += .Height + 10
            .Left = lngXPosition
        End With

        ' Positioned even while hidden, but only once DateDimTableName has created it.
        If Not (mucTableName Is Nothing) Then
            With mucTableName
                .Top = lngYPosition
                lngYPosition += .Height + 10
                .Left = lngXPosition
            End With
        End If

    End Sub

    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click

        Try
            Dim strPublicHolidayTableName As String
            ' Only this exact table name selects the alternate holiday table resource; any other
            ' name uses the default one.
            If mstrDateDimTableName = "ixmerix_date_dim" Then
                strPublicHolidayTableName = My.Resources.PublicHolidayTableNameRaltaza
            Else
                strPublicHolidayTableName = My.Resources.PublicHolidayTableName
            End If

            ' Non-convertible date or year text, or a name control that was never created, throws
            ' here, and the Catch shows that message through AppErrorHandle.
            Dim DimGenerator As New ALDateDimGenerator(ConnectionString, mucTableName.MyValue, CDate(mucFromDate.MyValue), CLng(mucYears.MyValue), mucDropTable.MyValue, False, strPublicHolidayTableName, mblnSQLServerMode)
            DimGenerator.Generate()
            MessageBox.Show("Date Dimension Table Generated Successfully.", "Generation Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch excError As Exception
            ErrorHandler.AppErrorHandle(excError)
        End Try

    End Sub

End Class
