' Displays a simple about form that closes when OK is clicked and, once closed, removes its
' "formAbout" entry from the shared cCurrentForms collection.
Imports System.Runtime.InteropServices
<Guid("FAFA1CA2-90BF-4584-BDC8-706C2DC90066"), ProgId("TaldeDex.About")> _
Public Class About
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        cCurrentForms.Remove("formAbout")
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        Me.Close()
    End Sub

End Class
