' Holds one style's font, back colour, alignment and borders as typed values, parsed from the
' string fields of a StyleInfo. Passing a StyleInfo to the constructor or to the StyleInfoSimple
' setter runs the parser, which assigns through the public properties. Each assignment therefore
' raises the matching ...Set event, the same as a direct assignment from a caller. Values that the
' StyleInfo does not mention keep whatever they held before. Width and TextFormat are never filled
' by the parser.
Imports System.Drawing

Public Class StyleInfoDetail

#Region " Enums "
    ''' <summary>
    ''' Border weights in the StyleInfo are parsed into this enum without regard to case, and
    ''' Enum.Parse also accepts numeric text such as "2".
    ''' </summary>
    Public Enum Border
        None = 0
        Thin = 1
        Thick = 2
    End Enum

    Public Enum HAlign
        Left = 0
        Centre = 1
        Right = 2
    End Enum

    Public Enum VAlign
        Top = 0
        Centre = 1
        Bottom = 2
    End Enum
#End Region

#Region " Variables "
    ''' <summary>
    ''' This is the source that the parser reads; it stays Nothing after the parameterless
    ''' constructor until StyleInfoSimple is set.
    ''' </summary>
    Private mobjStyleInfo As StyleInfo
    Private mstrFontFamily As String
    Private mstrFontSize As String
    Private mFontStyle As System.Drawing.FontStyle
    Private mobjBackColor As Color
    ''' <summary>
    ''' The alignments are nullable so that "not specified" is distinct from Left or Top, both of
    ''' which have the value 0.
    ''' </summary>
    Private mTextHAlign As HAlign?
    Private mTextVAlign As VAlign?
    Private mLeftBorder As Border
    Private mRightBorder As Border
    Private mTopBorder As Border
    Private mBottomBorder As Border
    Private mstrWidth As String
    Private mstrTextFormat As String
#End Region

#Region " Events "
    'Name, Size, FontStyle, BackColor, HAlign, VAlign, Borders, Width, TextFormat
    Public Event FontFamilySet(ByVal fontFamily As String)
    Public Event FontSizeSet(ByVal fontSize As String)
    Public Event FontStyleSet(ByVal fontStyle As System.Drawing.FontStyle)
    Public Event BackColorSet(ByVal backColor As System.Drawing.Color)
    Public Event HorizontalAlignmentSet(ByVal hAlign As HAlign?)
    Public Event VerticalAlignmentSet(ByVal vAlign As VAlign?)
    Public Event LeftBorderSet(ByVal leftBorder As Border)
    Public Event RightBorderSet(ByVal rightBorder As Border)
    Public Event TopBorderSet(ByVal topBorder As Border)
    Public Event BottomBorderSet(ByVal bottomBorder As Border)
    Public Event WidthSet(ByVal width As String)
    Public Event TextFormatSet(ByVal format As String)
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Fields keep their defaults: Nothing strings, FontStyle.Regular (0), Color.Empty, Nothing
    ''' alignments and Border.None.
    ''' </summary>
    Public Sub New()
        'no op
    End Sub

    ''' <summary>
    ''' Events raised while parsing here reach no handler, because none can be attached before New
    ''' returns.
    ''' </summary>
    Public Sub New(ByVal styleInfoSimple As StyleInfo)
        mobjStyleInfo = styleInfoSimple
        SetPropertiesFromStyleInfo()
    End Sub

#End Region

#Region " Procs "

    ''' <summary>
    ''' Requires mobjStyleInfo to be set; a Nothing StyleInfo throws on the first member access.
    ''' Running it again overwrites only the keys it finds and does not reset the rest.
    ''' </summary>
    Private Sub SetPropertiesFromStyleInfo()
        If Not String.IsNullOrEmpty(mobjStyleInfo.Font) Then
            ' "Name:Arial;Size:10;FontStyle:Bold" gives three pieces, and a piece without a colon
            ' is skipped. Only the key is trimmed, so "Size: 10" stores " 10". The value is the
            ' text between the first and second colons.
            Dim fontArray As String() = Split(mobjStyleInfo.Font, ";")
            For i As Integer = 0 To fontArray.Length - 1
                Dim fontPiece As String = fontArray(i)
                If InStr(fontPiece, ":") > 0 Then
                    Dim key As String = Trim(Split(fontPiece, ":")(0))
                    Dim value As String = Split(fontPiece, ":")(1)
                    Select Case key.ToUpper
                        Case "NAME"
                            Me.FontFamily = (value)
                        Case "SIZE"
                            Me.FontSize = value
                        Case "FONTSTYLE"
                            ' Only the three single styles match, so " Bold" with a space or
                            ' "Bold, Italic" leaves FontStyle unchanged.
                            Select Case value.ToUpper
                                Case "REGULAR"
                                    Me.FontStyle = System.Drawing.FontStyle.Regular
                                Case "BOLD"
                                    Me.FontStyle = System.Drawing.FontStyle.Bold
                                Case "ITALIC"
                                    Me.FontStyle = System.Drawing.FontStyle.Italic
                            End Select
                    End Select
                End If
            Next
        End If

        ' Only "#RRGGBB" after trimming is accepted; any other form leaves BackColor unchanged.
        If Not String.IsNullOrEmpty(mobjStyleInfo.BackColor) AndAlso
           (Left(Trim(mobjStyleInfo.BackColor), 1) = "#" And Len(Trim(mobjStyleInfo.BackColor)) = 7) Then
            ' For "#1A2B3C", the pairs 1A, 2B and 3C parse to 26, 43 and 60, giving an opaque
            ' FromArgb(26, 43, 60). A non-hex digit makes Short.Parse throw a FormatException.
            Dim HexString = Right(Trim(mobjStyleInfo.BackColor), 6)
            Dim RedHex As String = HexString(0) + HexString(1)
            Dim GreenHex As String = HexString(2) + HexString(3)
            Dim BlueHex As String = HexString(4) + HexString(5)
            Me.BackColor = Color.FromArgb(Short.Parse(RedHex, System.Globalization.NumberStyles.AllowHexSpecifier), _
                                          Short.Parse(GreenHex, System.Globalization.NumberStyles.AllowHexSpecifier), _
                                          Short.Parse(BlueHex, System.Globalization.NumberStyles.AllowHexSpecifier))
        End If


        ' An empty Border string produces no piece that contains a colon, so none of the borders
        ' is set.
        For Each borderPiece As String In Split(mobjStyleInfo.Border, ";")
            If InStr(borderPiece, ":") > 0 Then
                Dim key As String = Trim(Split(borderPiece, ":")(0))
                Dim value As String = Split(borderPiece, ":")(1)
                Select Case key.ToUpper
                    Case "TOPWEIGHT"
                        ' Enum.Parse returns Object, which is converted implicitly; a weight name
                        ' not in Border throws an ArgumentException.
                        Me.TopBorder = [Enum].Parse(GetType(Border), value, True)
                    Case "BOTTOMWEIGHT"
                        Me.BottomBorder = [Enum].Parse(GetType(Border), value, True)
                    Case "LEFTWEIGHT"
                        Me.LeftBorder = [Enum].Parse(GetType(Border), value, True)
                    Case "RIGHTWEIGHT"
                        Me.RightBorder = [Enum].Parse(GetType(Border), value, True)
                    ' The line-style keys are recognised but deliberately ignored, so they change
                    ' nothing.
                    Case "TOPLINESTYLE"
                    Case "BOTTOMLINESTYLE"
                    Case "LEFTLINESTYLE"
                    Case "RIGHTLINESTYLE"
                End Select
            End If
        Next


        ' An empty HAlign leaves TextHAlign as it was rather than clearing it, and text that names
        ' no HAlign member throws.
        If Not String.IsNullOrEmpty(mobjStyleInfo.HAlign) Then
            Me.TextHAlign = [Enum].Parse(GetType(HAlign), mobjStyleInfo.HAlign, True)
        End If
        If Not String.IsNullOrEmpty(mobjStyleInfo.VAlign) Then
            Me.TextVAlign = [Enum].Parse(GetType(VAlign), mobjStyleInfo.VAlign, True)
        End If
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Assigning a new StyleInfo re-parses it into the properties and raises their events.
    ''' </summary>
    Public Property StyleInfoSimple() As StyleInfo
        Get
            Return mobjStyleInfo
        End Get
        Set(ByVal value As StyleInfo)
            mobjStyleInfo = value
            SetPropertiesFromStyleInfo()
        End Set
    End Property

    ''' <summary>
    ''' Each setter stores the value and raises its event even when the value is unchanged.
    ''' </summary>
    Public Property FontFamily As String
        Get
            Return mstrFontFamily
        End Get
        Set(ByVal value As String)
            mstrFontFamily = value
            RaiseEvent FontFamilySet(value)
        End Set
    End Property

    Public Property FontSize As String
        Get
            Return mstrFontSize
        End Get
        Set(ByVal value As String)
            mstrFontSize = value
            RaiseEvent FontSizeSet(value)
        End Set
    End Property

    Public Property FontStyle As System.Drawing.FontStyle
        Get
            Return mFontStyle
        End Get
        Set(ByVal value As System.Drawing.FontStyle)
            mFontStyle = value
            RaiseEvent FontStyleSet(value)
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return mobjBackColor
        End Get
        Set(ByVal value As Color)
            mobjBackColor = value
            RaiseEvent BackColorSet(value)
        End Set
    End Property

    Public Property TextHAlign() As HAlign?
        Get
            Return mTextHAlign
        End Get
        Set(ByVal value As HAlign?)
            ' Both branches store the value as given, and the event also receives Nothing, so
            ' listeners can clear the alignment.
            If value.HasValue Then
                mTextHAlign = value
            Else
                mTextHAlign = Nothing
            End If
            RaiseEvent HorizontalAlignmentSet(value)
        End Set
    End Property

    Public Property TextVAlign() As VAlign?
        Get
            Return mTextVAlign
        End Get
        Set(ByVal value As VAlign?)
            ' A Nothing value passes through to the event in the same way as for TextHAlign.
            If value.HasValue Then
                mTextVAlign = value
            Else
                mTextVAlign = Nothing
            End If
            RaiseEvent VerticalAlignmentSet(value)
        End Set
    End Property

    Public Property LeftBorder() As Border
        Get
            Return mLeftBorder
        End Get
        Set(ByVal value As Border)
            mLeftBorder = value
            RaiseEvent LeftBorderSet(value)
        End Set
    End Property

    Public Property RightBorder() As Border
        Get
            Return mRightBorder
        End Get
        Set(ByVal value As Border)
            mRightBorder = value
            RaiseEvent RightBorderSet(value)
        End Set
    End Property

    Public Property TopBorder() As Border
        Get
            Return mTopBorder
        End Get
        Set(ByVal value As Border)
            mTopBorder = value
            RaiseEvent TopBorderSet(value)
        End Set
    End Property

    Public Property BottomBorder() As Border
        Get
            Return mBottomBorder
        End Get
        Set(ByVal value As Border)
            mBottomBorder = value
            RaiseEvent BottomBorderSet(value)
        End Set
    End Property

    ''' <summary>
    ''' Width is only ever set by callers, since the parser has no key for it.
    ''' </summary>
    Public Property Width As String
        Get
            Return mstrWidth
        End Get
        Set(ByVal value As String)
            mstrWidth = value
            RaiseEvent WidthSet(value)
        End Set
    End Property

    ''' <summary>
    ''' TextFormat is likewise only set by callers.
    ''' </summary>
    Public Property TextFormat As String
        Get
            Return mstrTextFormat
        End Get
        Set(ByVal value As String)
            mstrTextFormat = value
            RaiseEvent TextFormatSet(value)
        End Set
    End Property

#End Region


End Class
