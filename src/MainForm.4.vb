Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

End Class
