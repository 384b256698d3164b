' Fills a modal dialog's combo box with the names of the synchronized databases given to the
' constructor, then preselects the entry matching the current database description. OK or Cancel
' closes the form with that result, and F1 opens a help topic. The array must be set in the
' constructor because Load reads it.
Imports MaxExchSvrLib
Public Class DialogSelectAddressBook
    <CLSCompliant(False)> Dim AddressBooks() As SynchronizedDatabaseData
    <CLSCompliant(False)> Public Sub New(ByVal AddressBooks() As SynchronizedDatabaseData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AddressBooks = AddressBooks
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogSelectAddressBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/MaxExchange_Central_Address_Book_Folder_dialog.htm")
        End If
    End Sub

    Private Sub DialogSelectAddressBook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Entries with a null name are skipped, so combo box indices need not match array indices.
        For i As Integer = 0 To AddressBooks.GetUpperBound(0)
            If AddressBooks(i).bstrName <> vbNullString Then
                ComboBoxAddressBooks.Items.Add(AddressBooks(i).bstrName)
            End If
        Next
        Dim sDescription As String = ""
        GetDatabaseDescriptionW(sDescription)
        ' FindString matches by prefix, ignoring case, and returns -1 when nothing matches, which
        ' leaves no item selected.
        ComboBoxAddressBooks.SelectedIndex = ComboBoxAddressBooks.FindString(sDescription)
    End Sub
End Class
