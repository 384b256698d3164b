''' <summary>
''' Shows one row describing the synchronized address book for the name in sAddressBook, which the
''' caller sets before the form loads. Load builds the column headers, then fetches the data and
''' adds a single row only on success, reporting any other result in a message box.
''' </summary>
Public Class frmSynchAB

    Public sAddressBook As String = ""

    Private Sub SetHeaders()
        ListView1.Columns.Add("Address Book", 115, HorizontalAlignment.Left)
        ListView1.Columns.Add("DSN", 132, HorizontalAlignment.Left)
        ListView1.Columns.Add("Address Book ID", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("Address", 164, HorizontalAlignment.Left)
        ListView1.Columns.Add("Remotes", 130, HorizontalAlignment.Left)
    End Sub

    Private Sub GetSyncABData()
        Const E_SUCCESS = 0
        Const E_NO_SVR_RESPONSE = VARIABLE_INTEGER_INITIALVALUE
        Dim sAddrBook As String = "" ' returns the name of the address book
        Dim sDSN As String = "" ' returns the DSN of the server
        Dim lABid As Integer = 0 ' returns the Address Book ID
        Dim sSvrAddr As String = "" ' returns the address of the server
        Dim sRemotes As String = "" ' returns the remotes connected

        Dim hr As Integer = E_NO_SVR_RESPONSE

        hr = GetSynchronizedAddressBookW(sAddressBook, sAddrBook, sDSN, lABid, sSvrAddr, sRemotes)

        ' E_SUCCESS shows nothing; any other code that is not the no-response value appears with
        ' its number in the message.
        Select Case (hr)
            Case E_NO_SVR_RESPONSE
                MsgBox(sNoSvrResponse + " [GetSyncABData]", MsgBoxStyle.OkOnly, sMainFormTitle)
            Case E_SUCCESS
            Case Else
                MsgBox(sFunctionErrIn + " [GetSyncABData: " + CStr(hr) + "]", MsgBoxStyle.OkOnly, sMainFormTitle)
        End Select

        If hr = E_SUCCESS Then
            Dim Item As ListViewItem

            Item = ListView1.Items.Add(sAddrBook)
            Item.SubItems.Add(sDSN)
            ' The ID is shown in hexadecimal, so 255 appears as FF.
            Item.SubItems.Add(lABid.ToString("X"))
            Item.SubItems.Add(sSvrAddr)
            Item.SubItems.Add(sRemotes)
        End If
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmSynchAB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' KeyPreview lets the form's KeyDown handler see F1 even while a control such as the list
        ' has focus.
        KeyPreview = True
        SetHeaders()
        GetSyncABData()
    End Sub
    Private Sub frmSynchAB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Synchronized_Address_Book_Remote.htm")
        End If
    End Sub

End Class
