' 代替部品 (stand-in): カレンダー画面 — replaces the maker's calendar dialog, not the original code.
Namespace FrmMCalender
    ' mdteDate の日を表示し、選んだ日を mdteDate に返す
    Public Class frmMCalender
        Inherits Form
        Public mdteDate As Date
        Public mblnOutFlag As Boolean
        ' 8pt: Mono は既定の 8.25pt では日付を描かない
        Private WithEvents mcal As New MonthCalendar With {.MaxSelectionCount = 1, .Font = New Font(FontFamily.GenericSansSerif, 8)}
        Private mblnInit As Boolean

        Public Sub New()
            Text = "カレンダー" : FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
            Controls.Add(mcal)
            AddHandler fncButtons(Me, DialogResult.Cancel).Click, Sub() subChoose()
            ClientSize = New Size(Math.Max(mcal.Width, 180), mcal.Height + 34)
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            mblnOutFlag = False
            mblnInit = True
            mcal.SetDate(If(mdteDate < mcal.MinDate OrElse mdteDate > mcal.MaxDate, Today, mdteDate))
            mblnInit = False
            ActiveControl = mcal
        End Sub

        Private Sub mcal_DateSelected(sender As Object, e As DateRangeEventArgs) Handles mcal.DateSelected
            If Not mblnInit Then subChoose()
        End Sub

        Private Sub subChoose()
            mdteDate = mcal.SelectionStart.Date : mblnOutFlag = True
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
