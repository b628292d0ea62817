' Wraps a DevExpress combo box that shows one tag field's value, or a placeholder with all values
' in its dropdown when there are several. ValueList fills the combo, NumericOnly picks the
' placeholder and makes edits numeric, and FieldName decides whether values pass through ToProper
' while gUsePropercaseTags is set. The combo's change and double-click are re-raised as this
' control's own events.
Partial Public Class uctrlDropdownTextbox
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Event EditValueChanged(sender As uctrlDropdownTextbox, e As EventArgs)
    Public Event DoubleClicked(sender As uctrlDropdownTextbox, e As EventArgs)

#Region "Properties"

    Public Property FieldName As String
        Get
            Return mLabelText
        End Get
        Set(value As String)
            mLabelText = GetString(value)
        End Set
    End Property
    Private mLabelText As String

    Public Property ValueList As List(Of String)
        Get
            Return mValueList
        End Get
        Set(value As List(Of String))
            Dim mcbo As DevExpress.XtraEditors.ComboBoxEdit
            Dim mCount As Integer
            Dim mResults As String
            Try
                mValueList = value
                ' A Nothing list is stored but leaves the combo's text and items untouched.
                If value Is Nothing Then
                    Exit Property
                End If

                mcbo = cboText
                mCount = mValueList.Count
                ' 0 values clear the text and items, 1 shows that value, and 2 or more show a
                ' placeholder with each value added to the dropdown; the dropdown button is
                ' visible only in the last case.
                Select Case mCount
                    Case 0
                        mcbo.Text = ""
                        mcbo.Properties.Buttons(0).Visible = False
                        mcbo.Properties.Items.Clear()
                    Case 1
                        If (gUsePropercaseTags = True) And Not FieldName.StartsWith("MUSICBRAINZ") Then
                            mcbo.Text = mValueList(0).ToProper
                        Else
                            mcbo.Text = mValueList(0)
                        End If
                        mcbo.Properties.Buttons(0).Visible = False
                        mcbo.Properties.Items.Clear()
                    Case Else
                        ' NumericOnly is read at set time, so set it before ValueList; numeric
                        ' fields get "[mv]", which the validation below accepts.
                        If Not mNumericicOnly Then
                            mResults = "[multiple values]"
                        Else
                            mResults = "[mv]"
                        End If
                        mcbo.Text = mResults
                        mcbo.Properties.Items.Clear()
                        For Each mItem As String In mValueList
                            If (gUsePropercaseTags = True) And Not FieldName.StartsWith("MUSICBRAINZ") Then
                                mcbo.Properties.Items.Add(mItem.ToProper)
                            Else
                                mcbo.Properties.Items.Add(mItem)
                            End If
                        Next
                        mcbo.Properties.Buttons(0).Visible = True
                End Select
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private mValueList As List(Of String)

    Public Property Value As String
        Get
            ' Reads the combo text, so after several values this returns the placeholder.
            Return cboText.Text
        End Get
        Set(value As String)
            cboText.Text = value
        End Set
    End Property
    Private mValue As String

    Public Property NumericOnly As Boolean
        Get
            Return mNumericicOnly
        End Get
        Set(value As Boolean)
            mNumericicOnly = value
        End Set
    End Property
    Private mNumericicOnly As Boolean = False


#End Region

#Region "Events"

    Private Sub cboText1_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles cboText.EditValueChanging
        Try
            'Validate the new value, cancel event if invalid

            If Not mNumericicOnly Then
                If (gUsePropercaseTags = True) And Not FieldName.StartsWith("MUSICBRAINZ") Then
                    e.NewValue = GetString(e.NewValue).ToProper
                End If
            Else
                ' Empty input and "[mv]" are accepted unchanged, so a field can be cleared and can
                ' keep its multi-value state.
                If e.NewValue = "" Then Exit Sub

                Dim mText = Convert.ToString(e.NewValue).Trim
                Dim mResult As Double
                If mText = "[mv]" Then Exit Sub
                e.NewValue = mText.Trim
                ' The trimmed text must parse as a Double: " 12.5 " becomes "12.5", while "12a"
                ' cancels the edit and the old text stays.
                e.Cancel = Not Double.TryParse(mText, mResult)
            End If
        Catch ex As Exception
            ' Any exception during validation rejects the edit.
            e.Cancel = True
        End Try
    End Sub

    Private Sub cboText_EditValueChanged(sender As Object, e As EventArgs) Handles cboText.EditValueChanged
        ' Re-raised with this control as sender, not the inner combo.
        RaiseEvent EditValueChanged(Me, e)
    End Sub

    Private Sub cboText_DoubleClick(sender As Object, e As EventArgs) Handles cboText.DoubleClick
        RaiseEvent DoubleClicked(Me, e)
    End Sub

#End Region

End Class
