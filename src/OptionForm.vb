''' <summary>
''' Options dialog for choosing a language: OK and Cancel set the dialog result and close the form,
''' and SelectedLanguage passes straight through to the language drop-down, so it can be set before
''' the dialog is shown and read after it returns.
''' </summary>
Public Class OptionForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must run after InitializeComponent, which creates the drop-down that this call acts on.
        LanguageDropDownList1.InitializeOriginalComponent()

    End Sub

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(sender As System.Object, e As System.EventArgs) Handles cancelAndCloseButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private valueOfSelectedLanguage As String
    Public Property SelectedLanguage As String
        Get
            Return LanguageDropDownList1.SelectedLanguage
        End Get
        Set(value As String)
            LanguageDropDownList1.SelectedLanguage = value
        End Set
    End Property

End Class
