' Stand-in for the VSPrinter document renderer, which no registry here serves: the document is laid
' out as monospaced text (about 120 twips a character) and is the control's Text.
Namespace VSPrinter8Lib

    Public Enum TextAlignSettings
        taLeftTop
        taLeftMiddle
        taLeftBottom
        taCenterTop
        taCenterMiddle
        taCenterBottom
        taRightTop
        taRightMiddle
        taRightBottom
        taJustTop
        taJustMiddle
        taJustBottom
    End Enum

    Public Enum TableBorderSettings
        tbNone
        tbBottom
        tbTop
        tbTopBottom
        tbBox
        tbColumns
        tbAll
    End Enum

    Public Class VSPrinter
        Inherits TextBox

        Private Const TWIPS As Integer = 120

        Public Property Device As String = ""
        Public Property Preview As Boolean
        Public Property MarginLeft As Double
        Public Property LineSpacing As Double
        Public Property SpaceBefore As Double
        Public Property Columns As Integer = 1
        Public Property CurrentY As Double
        Public Property TableSep As String = "|;"
        Public Property FontSize As Single = 10
        Public Property FontBold As Boolean
        Public Shadows Property TextAlign As TextAlignSettings
        Public Property TableBorder As TableBorderSettings

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            BackColor = Color.White
            Font = New Font(FontFamily.GenericMonospace, 10)
        End Sub

        Public ReadOnly Property PageWidth() As Double
            Get
                Return 12240
            End Get
        End Property

        Public Sub StartDoc()
            Text = ""
            CurrentY = 0
        End Sub

        Public Sub EndDoc()
        End Sub

        ' Appends a line; centre and right alignments are padded to the column width of the page.
        Public WriteOnly Property Paragraph() As String
            Set(ByVal value As String)
                Dim w As Integer = PageWidth / TWIPS / Math.Max(1, Columns)
                Select Case TextAlign \ 3
                    Case 1 : value = Fit(value, w, "^").TrimEnd()
                    Case 2 : value = Fit(value, w, ">")
                End Select
                AddLine(value)
            End Set
        End Property

        ' Format: cells split by the first TableSep char, rows ended by the second; each format cell
        ' is an optional alignment < ^ > and a width in twips.
        Public Sub AddTable(ByVal format As String, ByVal header As String, ByVal body As String, _
                            Optional ByVal headerColor As Object = Nothing, Optional ByVal bodyColor As Object = Nothing, _
                            Optional ByVal headerRow As Object = Nothing)
            Dim cs As String = Mid(TableSep, 1, 1), rs As String = Mid(TableSep & ";", 2, 1)
            Dim lf() As String = Split(Split(format, rs)(0), cs)
            Dim lr As String
            If header <> "" Then body = header & body
            For Each lr In Split(body, rs)
                If lr = "" Then Continue For
                Dim lc() As String = Split(lr, cs), ls As String = ""
                For i As Integer = 0 To lf.Length - 1
                    Dim f As String = lf(i), a As String = "<"
                    If f <> "" AndAlso InStr("<^>", Mid(f, 1, 1)) > 0 Then a = Mid(f, 1, 1) : f = Mid(f, 2)
                    ls &= Fit(If(i < lc.Length, lc(i), ""), Math.Max(1, CInt(Val(f) / TWIPS)), a) & " "
                Next
                AddLine(ls.TrimEnd())
            Next
        End Sub

        Private Sub AddLine(ByVal s As String)
            Text &= s & vbCrLf
        End Sub

        ' Pads s to w columns; CJK characters take two columns.
        Private Shared Function Fit(ByVal s As String, ByVal w As Integer, ByVal a As String) As String
            Dim d As Integer = w
            For Each c As Char In s
                d -= If(AscW(c) >= &H2E80, 2, 1)
            Next
            If d <= 0 Then Return s
            If a = ">" Then Return Space(d) & s
            If a = "^" Then Return Space(d \ 2) & s & Space(d - d \ 2)
            Return s & Space(d)
        End Function
    End Class
End Namespace
