' Builds a user control that shows a version or change-log listing in a scrollable list box. The
' lines come either from a text file downloaded over HTTP or from a local change-log file beside
' the executable. The constructor lays out one or two caption labels above the list, fills the
' list and wires a selection handler. The download helper stops at an earlier version heading so
' that only newer entries appear, and the selection handler opens any https line.
Imports System.Diagnostics
Imports System.IO
Imports DevExpress.XtraEditors

Public Class UpdateAvailableDialog

    Inherits XtraUserControl

    ''' <summary>
    ''' The size values set a floor of 1024 by 550 while letting the control grow or shrink;
    ''' pURLforChangeLog is only checked for the word beta and is never downloaded here.
    ''' </summary>
    Public Sub New(pFromServer As Boolean, pTextLine1 As String, pTextLine2 As String, pURLforChangeLog As String)
        Me.MinimumSize = New System.Drawing.Size(1024, 550)
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.Size = New System.Drawing.Size(1040, 550)

        Dim lLayout As New DevExpress.XtraLayout.LayoutControl
        lLayout.Dock = System.Windows.Forms.DockStyle.Fill

        Dim lTextLine1 As New DevExpress.XtraEditors.LabelControl With {.Text = pTextLine1}
        lTextLine1.Font = New Drawing.Font("Consolas", 12)
        Dim lTextLine2 As New DevExpress.XtraEditors.LabelControl With {.Text = pTextLine2}
        lTextLine2.Font = New Drawing.Font("Consolas", 12)
        Dim lEmptySpcer As New DevExpress.XtraEditors.LabelControl
        Dim lspcr1 As New DevExpress.XtraEditors.SeparatorControl()

        Dim lScroll As New DevExpress.XtraEditors.XtraScrollableControl
        Dim lListBox1 As New DevExpress.XtraEditors.ListBoxControl With {.Parent = lScroll}
        lListBox1.Font = New Drawing.Font("Consolas", 8.25)
        lListBox1.Dock = DockStyle.Fill
        lLayout.AddItem(String.Empty, lTextLine1).TextVisible = False
        ' In Visual Basic a Nothing string compares equal to String.Empty, so both Nothing and an
        ' empty second line skip the second label and the spacer.
        If pTextLine2 <> String.Empty Then
            lLayout.AddItem(String.Empty, lTextLine2).TextVisible = False
            lLayout.AddItem(String.Empty, lEmptySpcer).TextVisible = False
        End If
        lLayout.AddItem(String.Empty, lScroll).TextVisible = False


        Dim txt As New List(Of String)
        If pFromServer Then
            Try
                Dim lFile As String
                Dim lServerFiles As List(Of String)

                ' The text is lowered before the check, so Beta or BETA also select the beta
                ' version file.
                If Not GetString(pURLforChangeLog).ToLower.Contains("beta") Then
                    lFile = gURLtoVersionFiles
                Else
                    lFile = gURLtoBetaVersionFiles
                End If
                lServerFiles = ReturnTextFromURL_AsList(lFile, False)

                ' Any exception here, including iterating a Nothing result from the download
                ' helper, is swallowed so the dialog still appears with an empty list.
                For Each line In lServerFiles
                    lListBox1.Items.Add(line.Replace(vbCrLf, String.Empty).Replace(vbLf, String.Empty)) 'bcuz VB.Net refuses to act like the rest of the world
                Next
            Catch ex As Exception

            End Try
        Else
            If File.Exists(Path.Combine(AppContext.BaseDirectory, "MMHChangeLog.txt")) Then
                Dim txtlines() = File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "MMHChangeLog.txt"))
                Dim l As String
                For I = 0 To txtlines.Count - 1
                    ' ReadAllLines already splits on line breaks; the replacements strip any stray
                    ' carriage return or line feed left inside a line.
                    l = txtlines(I).Replace(vbCrLf, String.Empty).Replace(vbLf, String.Empty).Replace(vbCr, String.Empty)
                    lListBox1.Items.Add(l) 'bcuz VB.Net refuses to act like the rest of the world
                Next
            End If
        End If
        Me.Controls.Add(lLayout)
        AddHandler lListBox1.SelectedValueChanged, AddressOf ListBoxControl1_SelectedValueChanged
        Me.Dock = DockStyle.Top
    End Sub


    Private Function ReturnTextFromURL_AsList(url As String, Optional skipBlankLines As Boolean = False) As List(Of String)
        ReturnTextFromURL_AsList = New List(Of String)
        Dim lInVersion As Integer = 0
        Dim content As String

        Try
            Using client As New System.Net.Http.HttpClient()
                ' Result blocks the calling thread until the response stream is available, so the
                ' constructor waits on the network.
                Using lStream As Stream = client.GetStreamAsync(url).Result
                    Using reader As StreamReader = New StreamReader(lStream)
                        Do While reader.Peek() >= 0
                            content = reader.ReadLine.Trim
                            ' The first three lines (counter 0 to 2) are always kept. After that,
                            ' a line starting with Version that contains the first five characters
                            ' of gVersionNumber or the text Version 6 ends reading without being
                            ' added. For example, if gVersionNumber begins with 1.2.3, a fourth
                            ' line reading Version 1.2.3 stops the list at three lines.
                            If lInVersion > 2 AndAlso content.StartsWith("Version ") AndAlso (content.Contains(gVersionNumber.Substring(0, 5)) OrElse content.Contains("Version 6")) Then
                                Exit Do
                            Else
                                ReturnTextFromURL_AsList.Add(content)
                            End If
                            lInVersion += 1
                        Loop
                    End Using
                End Using
            End Using
            Return ReturnTextFromURL_AsList
        Catch ex As Exception
            ReturnTextFromURL_AsList = Nothing
        End Try
    End Function

    Private Sub ListBoxControl1_SelectedValueChanged(sender As Object, e As EventArgs)
        Dim lListbox = TryCast(sender, ListBoxControl)
        If lListbox.SelectedValue.ToString.StartsWith("https://") Then
            Dim strURLString As String = lListbox.SelectedValue.ToString.Trim
            Using lProcess As New Process
                lProcess.StartInfo.UseShellExecute = True
                lProcess.StartInfo.FileName = strURLString
                lProcess.Start()
            End Using
        End If
    End Sub


End Class
