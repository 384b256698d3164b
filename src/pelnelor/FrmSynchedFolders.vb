''' <summary>
''' Lists the synchronized address books returned for the address book named in sAddressBook and
''' lets the user open a properties dialog for one of them. Load builds five columns, adds one row
''' per returned record, and selects the first row, so both the Properties button and a double-click
''' reach OnProperties with a selection. OnProperties reads the row's cell texts back and picks the
''' FTP or the general transport dialog from the transport column. It writes edited address and port
''' values back into the row only when the dialog returns OK. sAddressBook must be set before the
''' form loads, since Load passes it to the lookup.
''' </summary>
Public Class FrmSynchedFolders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the lookup in Load; each element becomes one list row, in array order.
    ''' </summary>
    Dim SynchronizedAddrBooks() As MaxExchSvrLib.SynchronizedAddrBookData
    Private m_sAddressBook As String = ""

    ''' <summary>
    ''' Set by the caller before showing the form; Load uses it for the lookup and OnProperties
    ''' hands it on to each properties dialog.
    ''' </summary>
    Public Property sAddressBook() As String
        Get
            Return m_sAddressBook
        End Get
        Set(ByVal Value As String)
            m_sAddressBook = Value
        End Set
    End Property

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Properties "
    Private Sub ButtonProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonProperties.Click
        Me.OnProperties()
    End Sub
#End Region

#Region " Form Load "
    Private Sub FrmSynchedFolders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ListViewAddrBks.Columns.Add("Address Book", 100, HorizontalAlignment.Left)
        Me.ListViewAddrBks.Columns.Add("Transport Type", 100, HorizontalAlignment.Left)
        Me.ListViewAddrBks.Columns.Add("Address Book ID", 100, HorizontalAlignment.Left)
        ' Server Address takes the width left after the four fixed 100-pixel columns and 4 more
        ' pixels; a 600-pixel list gives it 600 - 4 - 400 = 196.
        Me.ListViewAddrBks.Columns.Add("Server Address", ListViewAddrBks.Width - 4 - 100 - 100 - 100 - 100, HorizontalAlignment.Left)
        Me.ListViewAddrBks.Columns.Add("FTP Port Number", 100, HorizontalAlignment.Left)

        ' Rows are added only when the call returns EC_SUCCESS; any other result leaves the list
        ' empty and the Properties button's enabled state unchanged.
        Dim hr As Integer = GetSynchronizedAddrBksW(sAddressBook, SynchronizedAddrBooks)
        If hr = EC_SUCCESS Then
            Dim iIndex As Integer
            For iIndex = 0 To SynchronizedAddrBooks.GetUpperBound(0)
                Dim lvi As ListViewItem = ListViewAddrBks.Items.Add(SynchronizedAddrBooks(iIndex).bstrAddressBook)
                lvi.SubItems.Add(SynchronizedAddrBooks(iIndex).bstrTransportType)
                lvi.SubItems.Add(SynchronizedAddrBooks(iIndex).bstrAddressBookId)
                ' A second address is joined as "first, second"; OnProperties splits on the first
                ' comma and skips two characters, so this ", " separator must stay in step with
                ' it.
                Dim sAddr As String
                If SynchronizedAddrBooks(iIndex).bstrAddress2 <> "" Then
                    sAddr = SynchronizedAddrBooks(iIndex).bstrAddress + ", " + SynchronizedAddrBooks(iIndex).bstrAddress2
                Else
                    sAddr = SynchronizedAddrBooks(iIndex).bstrAddress
                End If
                lvi.SubItems.Add(sAddr)
                ' Only FTP rows carry ports, joined with ", " when a second address exists, so
                ' ports 21 and 2121 show as "21, 2121"; other transports show n/a, which
                ' OnProperties never reads because it uses the port column only for FTP.
                If SynchronizedAddrBooks(iIndex).bstrTransportType = "FTP" Then
                    If SynchronizedAddrBooks(iIndex).bstrAddress2 <> "" Then
                        lvi.SubItems.Add(SynchronizedAddrBooks(iIndex).lPort.ToString + ", " + SynchronizedAddrBooks(iIndex).lPort2.ToString)
                    Else
                        lvi.SubItems.Add(SynchronizedAddrBooks(iIndex).lPort.ToString)
                    End If
                Else
                    lvi.SubItems.Add("n/a")
                End If
            Next

            ' GetUpperBound returns -1 for an empty array, so with no records the button stays as
            ' it was and no row is selected.
            If SynchronizedAddrBooks.GetUpperBound(0) >= 0 Then
                Me.ButtonProperties.Enabled = True
                Me.ListViewAddrBks.Items(0).Selected = True
            End If
        End If

    End Sub
#End Region

#Region " ListViewAddrBks_DoubleClick "
    Private Sub ListViewAddrBks_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewAddrBks.DoubleClick
        Me.OnProperties()

    End Sub
#End Region

#Region " OnProperties "
    ''' <summary>
    ''' Works on the first selected row only and does nothing when no row is selected. The column
    ''' constants below must follow the column order added in Load.
    ''' </summary>
    Private Sub OnProperties()

        Dim SelectedIndices As ListView.SelectedIndexCollection
        Const ADDR_BK As Integer = 0
        Const TRANSPORT_TYPE As Integer = 1
        Const ADDR_BK_ID As Integer = 2
        Const SVR_ADDRESS As Integer = 3
        Const SVR_PORT As Integer = 4

        SelectedIndices = Me.ListViewAddrBks.SelectedIndices
        If SelectedIndices.Count > 0 Then
            Dim ItemNumber As Integer = SelectedIndices(0)
            Dim lvItem As ListViewItem = Me.ListViewAddrBks.Items(ItemNumber)

            ' Any transport text other than exactly "FTP" goes to the general dialog, and only its
            ' server address is written back.
            If lvItem.SubItems(TRANSPORT_TYPE).Text <> "FTP" Then
                Dim frm As New FrmTransportProperties
                frm.TextBoxAddrBk.Text = lvItem.SubItems(ADDR_BK).Text
                frm.TextBoxTransType.Text = lvItem.SubItems(TRANSPORT_TYPE).Text
                frm.TextBoxAddrBkId.Text = lvItem.SubItems(ADDR_BK_ID).Text
                frm.TextBoxSvrAddr.Text = lvItem.SubItems(SVR_ADDRESS).Text
                frm.sAddressBook = m_sAddressBook
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    lvItem.SubItems(SVR_ADDRESS).Text = frm.TextBoxSvrAddr.Text
                End If
                ' A form shown with ShowDialog is hidden rather than disposed when it closes, so
                ' it is disposed here after its values have been read.
                frm.Dispose()
            Else
                Dim frmFtp As New FrmFtpTransportProperties
                frmFtp.TextBoxAddrBk.Text = lvItem.SubItems(ADDR_BK).Text
                frmFtp.TextBoxTransType.Text = lvItem.SubItems(TRANSPORT_TYPE).Text
                frmFtp.TextBoxAddrBkId.Text = lvItem.SubItems(ADDR_BK_ID).Text
                Dim i As Integer
                Dim sAddress As String
                sAddress = lvItem.SubItems(SVR_ADDRESS).Text
                ' Splits "a, b" at the first comma: i = 1, Remove keeps "a", and Substring(i + 2)
                ' skips ", " to give "b"; with no comma the second box is left empty.
                i = sAddress.IndexOf(",")
                If i = -1 Then
                    frmFtp.TextBoxSvrAddr.Text = sAddress
                    frmFtp.TextBoxSvrAddr2.Text = ""
                Else
                    frmFtp.TextBoxSvrAddr.Text = sAddress.Remove(i, sAddress.Length - i)
                    frmFtp.TextBoxSvrAddr2.Text = sAddress.Substring(i + 2)
                End If
                sAddress = lvItem.SubItems(SVR_PORT).Text
                i = sAddress.IndexOf(",")
                If i = -1 Then
                    frmFtp.TextBoxPort.Text = sAddress
                    frmFtp.TextBoxPort2.Text = ""
                Else
                    frmFtp.TextBoxPort.Text = sAddress.Remove(i, sAddress.Length - i)
                    frmFtp.TextBoxPort2.Text = sAddress.Substring(i + 2)
                End If
                frmFtp.sAddressBook = m_sAddressBook
                If frmFtp.ShowDialog(Me) = DialogResult.OK Then
                    ' Rejoins the values in the same ", " form Load used, so the row can be split
                    ' the same way the next time it is opened.
                    If frmFtp.TextBoxSvrAddr2.Text <> "" Then
                        lvItem.SubItems(SVR_ADDRESS).Text = frmFtp.TextBoxSvrAddr.Text + ", " + frmFtp.TextBoxSvrAddr2.Text
                    Else
                        lvItem.SubItems(SVR_ADDRESS).Text = frmFtp.TextBoxSvrAddr.Text
                    End If
                    If frmFtp.TextBoxPort2.Text <> "" Then
                        lvItem.SubItems(SVR_PORT).Text = frmFtp.TextBoxPort.Text + ", " + frmFtp.TextBoxPort2.Text
                    Else
                        lvItem.SubItems(SVR_PORT).Text = frmFtp.TextBoxPort.Text
                    End If
                End If
                frmFtp.Dispose()
            End If
        End If
    End Sub
#End Region

#Region " KeyDown "
    ''' <summary>
    ''' F1 opens this form's help topic from sHelpFile.
    ''' </summary>
    Private Sub FrmSynchedFolders_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Synchronized_Address_Book_Server.htm")
        End If
    End Sub
#End Region

End Class
