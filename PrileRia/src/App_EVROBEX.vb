''' <summary>
''' Customer hook with no overrides: the form keeps its default behaviour.
''' </summary>
Friend Class App_EVROBEX
    Inherits SubFunc
    Friend Sub New(parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
    End Sub
End Class
