Imports DevExpress.Utils

Partial Class frmUmstellung
    Inherits DevExpress.XtraEditors.XtraForm

End Class
