' Shows a dialog that asks whether to process all address books or one chosen from a combo box.
' The constructor keeps the array of SynchronizedDatabaseData, and the Load handler fills the
' combo box from it. The Load handler also preselects the entry that FindString matches against
' description after GetDatabaseDescriptionW is called. The two radio buttons only enable or
' disable the combo box, and OK and Cancel only set DialogResult, so the caller reads the choice
' from the controls.
Imports MaxExchSvrLib

Public Class DlgProcessAddressBook

    <CLSCompliantAttribute(False)> _
    Dim AddressBooks() As SynchronizedDatabaseData

    <CLSCompliantAttribute(False)> _
    Public Sub New(ByVal AddressBooks() As SynchronizedDatabaseData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AddressBooks = AddressBooks

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub DlgProcessAddressBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            System.Windows.Forms.Help.ShowHelp(Me, sHelpFile, "maxpeer/Process_Data_packets.htm")
        End If
    End Sub

    Private Sub DlgProcess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        ' An empty array has upper bound -1, so the loop runs zero times and the combo box stays
        ' empty.
        For i = 0 To AddressBooks.GetUpperBound(0)
            ' In VB, comparing a String with Nothing treats Nothing as "", so this skips both null
            ' and empty names. Because of that, combo box indices stop matching array indices once
            ' any entry is skipped.
            If (AddressBooks(i).bstrName <> Nothing) Then
                ComboBoxSelectedAddrBook.Items.Add(AddressBooks(i).bstrName)
            End If
        Next
        Dim description As String = ""
        GetDatabaseDescriptionW(description)
        ' FindString returns the first item that starts with the text, ignoring case, or -1 if
        ' none does. Setting SelectedIndex to -1 leaves nothing selected.
        ComboBoxSelectedAddrBook.SelectedIndex = ComboBoxSelectedAddrBook.FindString(description)
    End Sub

    Private Sub RadioButtonAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAll.CheckedChanged
        ComboBoxSelectedAddrBook.Enabled = False
    End Sub

    Private Sub RadioButtonSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelected.CheckedChanged
        ComboBoxSelectedAddrBook.Enabled = True
    End Sub


End Class
