' Stands in for FastColoredTextBox (namespace FastColoredTextBoxNS): a plain multi-line TextBox
' without colouring. Its Text has CRLF line ends as the original has on Windows, and Selection
' gives the line and char of both ends of the selection in the direction it was made.
Namespace FastColoredTextBoxNS

    Public Enum Language
        Custom
        SQL
    End Enum

    ''' <summary>Colours of the original's service lines; only stored.</summary>
    Public Class ServiceColors
    End Class

    ''' <summary>A line (iLine) and a char in it (iChar), both from 0.</summary>
    Public Structure Place
        Public iChar As Integer
        Public iLine As Integer

        Public Sub New(iChar As Integer, iLine As Integer)
            Me.iChar = iChar
            Me.iLine = iLine
        End Sub
    End Structure

    ''' <summary>The selection: Start where it began (the anchor), End where the caret is. As in the
    ''' original, setting Start collapses the selection there and setting End extends it from Start.</summary>
    Public Class Range
        Private ReadOnly m_Box As FastColoredTextBox

        Friend Sub New(box As FastColoredTextBox)
            m_Box = box
        End Sub

        Public Property Start As Place
            Get
                Return m_Box.PlaceOf(m_Box.AnchorAndCaret()(0))
            End Get
            Set(value As Place)
                m_Box.SelectRange(m_Box.OffsetOf(value), m_Box.OffsetOf(value))
            End Set
        End Property

        Public Property [End] As Place
            Get
                Return m_Box.PlaceOf(m_Box.AnchorAndCaret()(1))
            End Get
            Set(value As Place)
                m_Box.SelectRange(m_Box.AnchorAndCaret()(0), m_Box.OffsetOf(value))
            End Set
        End Property
    End Class

    ''' <summary>Offsets (SelectionStart, SelectionLength, Select) count in the CRLF Text. The inner
    ''' TextBox may hold lone LF line ends (Mono inserts LF for Enter); those are translated.</summary>
    Public Class FastColoredTextBox
        Inherits TextBox
        Implements System.ComponentModel.ISupportInitialize

        Private m_Anchor As Integer = -1 ' inner offset where the selection began

        Public Sub New()
            Multiline = True
            AcceptsReturn = True
            AcceptsTab = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            AllowDrop = True
            Font = New Font("Courier New", 9.75F)
        End Sub

        ' The designer brackets its settings with these.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property AutoCompleteBracketsList As Char()
        Public Property AutoIndentCharsPatterns As String
        Public Property AutoScrollMinSize As Size
        Public Property BackBrush As Brush
        Public Property CharHeight As Integer
        Public Property CharWidth As Integer
        Public Property CommentPrefix As String = "//"
        Public Property DisabledColor As Color
        Public Property IsReplaceMode As Boolean
        Public Property Language As Language
        Public Property LeftBracket As Char
        Public Property RightBracket As Char
        Public Property Paddings As Padding
        Public Property SelectionColor As Color
        Public Property ServiceColors As ServiceColors
        Public Property Zoom As Integer = 100

        ' Text and SelectedText override, so Control-typed callers and Copy/Paste see CRLF too.
        Public Overrides Property Text As String
            Get
                Return ToCrLf(MyBase.Text)
            End Get
            Set(value As String)
                MyBase.Text = Normalize(value)
            End Set
        End Property

        Public Overrides Property SelectedText As String
            Get
                Return ToCrLf(MyBase.SelectedText)
            End Get
            Set(value As String)
                MyBase.SelectedText = Normalize(value)
            End Set
        End Property

        Public Shadows ReadOnly Property Lines As String()
            Get
                Return Text.Split({vbCrLf}, StringSplitOptions.None)
            End Get
        End Property

        Public ReadOnly Property Selection As Range
            Get
                Return New Range(Me)
            End Get
        End Property

        ' Setting it puts the caret there with nothing selected, as the original does.
        Public Shadows Property SelectionStart As Integer
            Get
                Return ToOuter(MyBase.SelectionStart)
            End Get
            Set(value As Integer)
                SelectRange(value, value)
            End Set
        End Property

        ' Shadows, not Overrides: Mono's own Select calls the virtual one with inner offsets. Mono's
        ' getter miscounts over line ends, so the length comes from SelectedText.
        Public Shadows Property SelectionLength As Integer
            Get
                Dim s = MyBase.SelectionStart
                Return ToOuter(s + MyBase.SelectedText.Length) - ToOuter(s)
            End Get
            Set(value As Integer)
                SelectRange(SelectionStart, SelectionStart + value)
            End Set
        End Property

        Public Overloads Sub [Select](start As Integer, length As Integer)
            SelectRange(start, start + length)
        End Sub

        ''' <summary>Selects from anchor to caret (offsets in Text); a caret before the anchor selects backward.</summary>
        Friend Sub SelectRange(anchor As Integer, caret As Integer)
            Dim a = ToInner(anchor), c = ToInner(caret)
            MyBase.Select(Math.Min(a, c), Math.Abs(c - a))
            m_Anchor = a
        End Sub

        ''' <summary>Anchor and caret as offsets in Text: backward when the anchor is the selection's end.</summary>
        Friend Function AnchorAndCaret() As Integer()
            Dim s = MyBase.SelectionStart, e = s + MyBase.SelectedText.Length
            If e > s AndAlso m_Anchor = e Then Return {ToOuter(e), ToOuter(s)}
            Return {ToOuter(s), ToOuter(e)}
        End Function

        Friend Function PlaceOf(offset As Integer) As Place
            Dim t = Text, line = 0, lineStart = 0
            For i = 0 To Math.Min(offset, t.Length) - 1
                If t(i) = ControlChars.Lf Then line += 1 : lineStart = i + 1
            Next
            Return New Place(offset - lineStart, line)
        End Function

        Friend Function OffsetOf(p As Place) As Integer
            Dim ls = Lines, line = Math.Max(0, Math.Min(p.iLine, ls.Length - 1)), offset = 0
            For i = 0 To line - 1
                offset += ls(i).Length + 2
            Next
            Return offset + Math.Max(0, Math.Min(p.iChar, ls(line).Length))
        End Function

        ' Shift with nothing selected starts a keyboard selection at the caret.
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.Shift AndAlso MyBase.SelectedText.Length = 0 Then m_Anchor = MyBase.SelectionStart
            MyBase.OnKeyDown(e)
        End Sub

        ' A click without Shift puts the anchor where it lands; dragging keeps it there.
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim shift = (ModifierKeys And Keys.Shift) = Keys.Shift
            If shift AndAlso MyBase.SelectedText.Length = 0 Then m_Anchor = MyBase.SelectionStart
            MyBase.OnMouseDown(e)
            If Not shift Then m_Anchor = MyBase.SelectionStart
        End Sub

        ' CRLF or LF line ends become CRLF; a lone CR is dropped.
        Private Shared Function Normalize(value As String) As String
            Return If(value, "").Replace(vbCrLf, vbLf).Replace(vbCr, "").Replace(vbLf, vbCrLf)
        End Function

        Private Shared Function ToCrLf(value As String) As String
            Return value.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Function

        Private Shared Function IsLoneLf(s As String, i As Integer) As Boolean
            Return s(i) = ControlChars.Lf AndAlso (i = 0 OrElse s(i - 1) <> ControlChars.Cr)
        End Function

        Private Function ToOuter(inner As Integer) As Integer
            Dim s = MyBase.Text, outer = inner
            For i = 0 To Math.Min(inner, s.Length) - 1
                If IsLoneLf(s, i) Then outer += 1
            Next
            Return outer
        End Function

        Private Function ToInner(outer As Integer) As Integer
            Dim s = MyBase.Text, o = 0, i = 0
            While i < s.Length AndAlso o < outer
                o += If(IsLoneLf(s, i), 2, 1)
                i += 1
            End While
            Return i
        End Function
    End Class

End Namespace
