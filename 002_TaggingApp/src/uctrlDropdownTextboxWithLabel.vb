' Shows one tag field in a DevExpress combo box next to a label, with the field name as the label
' text and any multiple values listed in the dropdown. ValueList fills the combo.
' EditValueChanging vets each edit, rewriting text through ToProper when gUsePropercaseTags is set
' or, in NumericOnly mode, requiring a number.
Partial Public Class uctrlDropdownTextboxWithLabel
    Inherits DevExpress.XtraEditors.XtraUserControl

#Region "Properties"

    Public Property FieldName As String
        Get
            Return mLabelText
        End Get
        Set(value As String)
            Try
                mLabelText = GetString(value)
                ' The label shortens "MUSICBRAINZ_" to "MB_", so "MUSICBRAINZ_ALBUMID" shows as
                ' "MB_ALBUMID", while FieldName keeps the full name for the prefix check.
                lblLabel.Text = mLabelText.Replace("MUSICBRAINZ_", "MB_")
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private mLabelText As String

    Public Property ValueList As List(Of String)
        Get
            Return mValueList
        End Get
        Set(value As List(Of String))
            mValueList = value
            ' A Nothing list is stored but leaves the combo untouched; values are shown as given,
            ' with no ToProper, and the placeholder is always "[multiple values]" whatever
            ' NumericOnly is.
            If Not value Is Nothing Then
                Select Case mValueList.Count
                    Case 0
                        cboText.Text = ""
                        cboText.Properties.Buttons(0).Visible = False
                        cboText.Properties.Items.Clear()
                    Case 1
                        cboText.Text = mValueList(0)
                        cboText.Properties.Buttons(0).Visible = False
                        cboText.Properties.Items.Clear()
                    Case Else
                        cboText.Text = "[multiple values]"
                        cboText.Properties.Items.Clear()
                        For Each mItem As String In mValueList
                            cboText.Properties.Items.Add(mItem)
                        Next
                        cboText.Properties.Buttons(0).Visible = True
                End Select
            End If
        End Set
    End Property
    Private mValueList As List(Of String)

    Public Property Value As String
        Get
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
                ' An unset FieldName is treated as a field without the MUSICBRAINZ prefix.
                If (gUsePropercaseTags = True) AndAlso (FieldName Is Nothing OrElse Not FieldName.StartsWith("MUSICBRAINZ")) Then
                    e.NewValue = GetString(e.NewValue).ToProper
                End If
            Else
                If e.NewValue = "" Then Exit Sub

                Dim mText = Convert.ToString(e.NewValue).Trim
                Dim mResult As Double
                ' In NumericOnly mode the long placeholder written by ValueList is swapped for
                ' "[mv]" and accepted, so it is not rejected as a non-number.
                If mText = "[multiple values]" Then
                    e.NewValue = "[mv]"
                    Exit Sub
                End If
                If mText = "[mv]" Then Exit Sub
                e.NewValue = mText.Trim
                ' The trimmed text must parse as a Double: " 7 " is kept as "7", while "seven"
                ' cancels the edit and the old text stays.
                e.Cancel = Not Double.TryParse(mText, mResult)
            End If
        Catch ex As Exception
            ' Any exception during validation rejects the edit.
            e.Cancel = True
        End Try
    End Sub

#End Region

End Class
