''' <summary>
''' One cell of the NumberView read-out. It shows a single digit, letter or sign, drawn from the
''' application's glyph bitmaps and stretched over the whole cell, so NumberView can resize the cells
''' freely. Each Set... call replaces what the cell shows.
''' </summary>
Public Class LED
    Inherits Control

    Private m_glyph As Bitmap = Nothing

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Not IsNothing(m_glyph) Then
            e.Graphics.DrawImage(m_glyph, Me.ClientRectangle)
        End If
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Each glyph is a new copy of a resource: the one it replaces is disposed here rather than
    ''' left to the finalizer thread.
    ''' </summary>
    Private Sub SetGlyph(ByVal glyph As Bitmap)
        If Not IsNothing(m_glyph) Then
            m_glyph.Dispose()
        End If
        m_glyph = glyph
        Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the digit nNumber, 0 to 9.
    ''' </summary>
    Public Sub SetNumber(ByVal nNumber As Integer)
        Select Case nNumber
            Case 0
                SetGlyph(My.Resources.zero)
            Case 1
                SetGlyph(My.Resources.one)
            Case 2
                SetGlyph(My.Resources.two)
            Case 3
                SetGlyph(My.Resources.three)
            Case 4
                SetGlyph(My.Resources.four)
            Case 5
                SetGlyph(My.Resources.five)
            Case 6
                SetGlyph(My.Resources.six)
            Case 7
                SetGlyph(My.Resources.seven)
            Case 8
                SetGlyph(My.Resources.eight)
            Case 9
                SetGlyph(My.Resources.nine)
        End Select
    End Sub

    Public Sub SetBlank()
        SetGlyph(My.Resources.blanknum)
    End Sub

    Public Sub SetPoint()
        SetGlyph(My.Resources.pointspot)
    End Sub

    Public Sub SetColon()
        SetGlyph(My.Resources.colon)
    End Sub

    Public Sub SetNegative()
        SetGlyph(My.Resources.negsign)
    End Sub

    Public Sub SetDegC()
        SetGlyph(My.Resources.degC)
    End Sub

    Public Sub SetAmpsLetter()
        SetGlyph(My.Resources.ampsltr)
    End Sub

    Public Sub SetVoltsLetter()
        SetGlyph(My.Resources.voltsltr)
    End Sub

    Public Sub SetHLetter()
        SetGlyph(My.Resources.hLetter)
    End Sub

    Public Sub SetSLetter()
        SetGlyph(My.Resources.Sletter)
    End Sub

    Public Sub SetALetter()
        SetGlyph(My.Resources.ALetter)
    End Sub

    Public Sub SetBLetter()
        SetGlyph(My.Resources.BLetter)
    End Sub

    Public Sub SetDLetter()
        SetGlyph(My.Resources.DLetter)
    End Sub

    Public Sub SetELetter()
        SetGlyph(My.Resources.ELetter)
    End Sub

    Public Sub SetLLetter()
        SetGlyph(My.Resources.LLetter)
    End Sub

    Public Sub SetNLetter()
        SetGlyph(My.Resources.NLetter)
    End Sub

    Public Sub SetOLetter()
        SetGlyph(My.Resources.OLetter)
    End Sub

    Public Sub SetPLetter()
        SetGlyph(My.Resources.PLetter)
    End Sub

End Class
