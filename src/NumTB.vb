''' <summary>
''' A TextBox that takes numbers only, with the same key filter as the element grid
''' (Yagicad6.txtBox_KeyPress), plus a minus sign when AllowNegative is set.
''' </summary>
Public Class NumTB
    Inherits TextBox

    Public Property AllowNegative As Boolean = False

    ''' <summary>
    ''' The text read as a number in the current culture; text that is not a number reads as 0.
    ''' </summary>
    Public Property Value As Single
        Get
            Dim v As Single = 0
            Single.TryParse(Me.Text, v)
            Return v
        End Get
        Set(ByVal newval As Single)
            Me.Text = newval.ToString
        End Set
    End Property

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim neg As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NegativeSign
        Select Case e.KeyChar
            Case "0"c To "9"c, Chr(8), Chr(13)
            Case Else
                If e.KeyChar = sep Then
                    e.Handled = Me.Text.Contains(sep)
                Else
                    e.Handled = Not (AllowNegative AndAlso e.KeyChar = neg AndAlso Not Me.Text.Contains(neg))
                End If
        End Select
        MyBase.OnKeyPress(e)
    End Sub
End Class
