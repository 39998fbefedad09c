' Routes the start button, the start-crawl menu item and Enter in the start URL box to one shared
' StartCrawlAsync, and the recheck menu item to RecheckSelectedRowAsync.
Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Await StartCrawlAsync()
    End Sub

    Private Async Sub bbiMenuStartCrawl_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiMenuStartCrawl.ItemClick
        Await StartCrawlAsync()
    End Sub

    Private Async Sub txtStartUrl_KeyDown(sender As Object, e As KeyEventArgs) Handles txtStartUrl.KeyDown
        ' Only the Enter path checks CanStartCrawl here; the button and menu handlers call
        ' StartCrawlAsync without checking.
        If e.KeyCode = Keys.Enter AndAlso CanStartCrawl() Then
            ' This must come before the Await, because the handler returns to the key event's
            ' raiser at the first incomplete await, and a later setting would not take effect.
            e.SuppressKeyPress = True
            Await StartCrawlAsync()
        End If
    End Sub

    Private Async Sub bbiRecheckRow_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiRecheckRow.ItemClick
        Await RecheckSelectedRowAsync()
    End Sub
End Class
