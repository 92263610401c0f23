''' <summary>
''' The registration notice form. Only its type is used, as a key of the help topic table
''' (basHelp.Help_Init), so it has no content of its own.
''' </summary>
Friend Class frmSWSplash
    Inherits System.Windows.Forms.Form
End Class
