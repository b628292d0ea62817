Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Shows one of the program's PDF documents, chosen by number; they ship in the Docs folder beside
''' the program. 1: the usage notes.
''' </summary>
Public Class frmPDFViewer
    Private ReadOnly _DocumentFile As String = ""

    Public Sub New(pDocument As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        Select Case pDocument
            Case 1
                _DocumentFile = Path.Combine(AppContext.BaseDirectory, "Docs", "UsageNotes.pdf")
                Me.Text = "Music Media Helper - Usage Notes"
        End Select
    End Sub

    Private Sub frmPDFViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DocumentFile <> "" AndAlso File.Exists(_DocumentFile) Then
            PdfViewer1.LoadDocument(_DocumentFile)
        Else
            XtraMessageBox.Show("Document not found: " & _DocumentFile, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
End Class
