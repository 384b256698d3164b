''' <summary>
''' Lists the sites connected to one address book, which the caller names in sAddressBook before the
''' form loads. On Load the form enables KeyPreview, builds four columns, then asks the server
''' through GetConnectedSitesW to fill m_ConnSiteData. It adds one list row per returned site. If
''' the call fails, a message is shown and the list stays empty.
''' </summary>
Public Class frmConnSites
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is filled by GetConnectedSitesW, and each element becomes one row of ListView1.
    ''' </summary>
    Dim m_ConnSiteData() As MaxExchSvrLib.ConnectedSiteData
    Public sAddressBook As String = ""

#Region " Windows Form Designer generated code "

    Private Sub SetHeaders()

        Me.ListView1.Columns.Add("Name", 129, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Address Book ID", 100, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Transport", 100, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Direction", 101, HorizontalAlignment.Left)

    End Sub


    Private Sub GetConnectedSites()

        Dim lRetCode As Integer = VARIABLE_INTEGER_INITIALVALUE
        Dim lCntr As Integer
        Dim lvItem As ListViewItem
        Dim sDirOutg, sDirIncm As String

        Dim sTrnspFTP As String = rm.GetString("TrnspTypeFTP")
        Dim sTrnspNet As String = rm.GetString("TrnspTypeNetwork")

        sDirOutg = rm.GetString("DirectionOutg")
        sDirIncm = rm.GetString("DirectionIncm")

        'call maxexchsrv and get the connected modules

        lRetCode = GetConnectedSitesW(sAddressBook, m_ConnSiteData)

        Select Case lRetCode
            ' A result still equal to the initial value is reported as no server response. Any
            ' other non-zero code is shown as an error, and only 0 goes on to fill the list.
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetConnectedSites]", MsgBoxStyle.OkOnly, sMainFormTitle)
                Exit Sub
            Case 0
            Case Else
                MsgBox(sFunctionErrIn & " [GetConnectedSites: " & lRetCode & "]", MsgBoxStyle.OkOnly, sMainFormTitle)
                Exit Sub
        End Select

        For lCntr = 0 To m_ConnSiteData.GetUpperBound(0)

            lvItem = Me.ListView1.Items.Add(m_ConnSiteData(lCntr).bstrSiteName)
            ' The ID is shown in hexadecimal, so 255 appears as FF.
            lvItem.SubItems.Add(m_ConnSiteData(lCntr).lAddressBookID.ToString("X"))

            ' Both FTP codes share one label. A transport matching none of these cases adds no
            ' subitem, so the direction text would land in the Transport column.
            Select Case m_ConnSiteData(lCntr).lTransportType
                Case CONNECTEDSITES_TRNSP_FTP2, CONNECTEDSITES_TRNSP_FTP
                    lvItem.SubItems.Add(sTrnspFTP)
                Case CONNECTEDSITES_TRNSP_NTWRK
                    lvItem.SubItems.Add(sTrnspNet)
                Case CONNECTEDSITES_TRNSP_HTTP
                    lvItem.SubItems.Add("HTTP")
            End Select

            Select Case m_ConnSiteData(lCntr).lDirection

                Case CONNECTEDSITES_DIRECTION_OUTGOING
                    lvItem.SubItems.Add(sDirOutg)

                Case CONNECTEDSITES_DIRECTION_INCOMING
                    lvItem.SubItems.Add(sDirIncm)

            End Select

        Next

EndSub:

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub frmConnSites_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' KeyPreview lets this form's KeyDown handler see F1 even while the list has focus.
        Me.KeyPreview = True
        ' The columns must exist before GetConnectedSites adds rows, so that the subitems line up
        ' under them.
        Call SetHeaders()
        Call GetConnectedSites()

    End Sub


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmConnSites_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 Then Help.ShowHelp(Me, sHelpFile, "maxpeer/Connected_Sites.htm")

    End Sub


    Private Sub frmConnSites_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

    End Sub
End Class
