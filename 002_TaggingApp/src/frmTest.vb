Imports DevExpress.XtraEditors
Imports VelsaVo

''' <summary>
''' Partial form; its size and title are set in InitializeComponent.
''' </summary>
Public Class frmTest
    Private FilesToGet() As String
    Dim ready As Boolean = True
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
End Class
