Namespace Classes
    ''' <summary>
    ''' Hover look of buttons and check boxes.
    ''' </summary>
    Public Class Util
        ''' <summary>
        ''' Colors a hovered button can take, chosen by the index passed to ButtonMouseEnter.
        ''' </summary>
        Private Shared ReadOnly HoverColors As Color() = {Color.LightSkyBlue, Color.LightSteelBlue, Color.LightGreen}
        ''' <summary>
        ''' A single saved color serves every button. ButtonMouseLeave restores whatever the last
        ''' ButtonMouseEnter stored, so it relies on each leave following the enter of the same
        ''' button.
        ''' </summary>
        Private Shared _savedBackColor As Color

        Public Shared Sub ButtonMouseEnter(sender As Object, n As Integer)
            Dim b = TryCast(sender, Button)
            If b Is Nothing Then Return
            _savedBackColor = b.BackColor
            ' The index wraps around the palette: n = 4 gives 4 Mod 3 = 1, LightSteelBlue; n = -2
            ' gives 2, LightGreen.
            b.BackColor = HoverColors(Math.Abs(n) Mod HoverColors.Length)
        End Sub

        Public Shared Sub ButtonMouseLeave(sender As Object)
            Dim b = TryCast(sender, Button)
            If b Is Nothing Then Return
            b.BackColor = _savedBackColor
        End Sub

        Public Shared Sub CheckBoxMouseEnter(sender As Object)
            Dim c = TryCast(sender, CheckBox)
            If c Is Nothing Then Return
            ' Only the Underline flag is added here and removed on leave, so other styles such as
            ' Bold survive the hover.
            c.Font = New Font(c.Font, c.Font.Style Or FontStyle.Underline)
        End Sub

        Public Shared Sub CheckBoxMouseLeave(sender As Object)
            Dim c = TryCast(sender, CheckBox)
            If c Is Nothing Then Return
            c.Font = New Font(c.Font, c.Font.Style And Not FontStyle.Underline)
        End Sub
    End Class
End Namespace
