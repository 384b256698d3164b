' Lets the user choose one of the address book's favorite lists and import it as an initial
' distribution list, then waits for the server before confirming. Load fills the list box from
' GetFavoritesW. OK passes the chosen item's sequence number to ImportLstInitialDistLstW, and on
' success a timer polls the shared bServerReady flag until it is True, then shows the list name
' and returns OK. sAddressBook must be set before the form loads, since both server calls use it.
Option Strict On
Option Explicit On

Imports MaxExchSvrLib
Public Class frmImportLstID
    Inherits System.Windows.Forms.Form

    Private m_FavData() As FavoriteData
    ''' <summary>
    ''' The item chosen at OK, kept so the timer tick can name it in the closing message.
    ''' </summary>
    Private FavDta As MultItem
    ''' <summary>
    ''' Return code of the last server call: 0 is success, the initial sentinel value means no
    ''' response came, and any other value is an error code shown to the user.
    ''' </summary>
    Private iRet As Integer
    Private m_sAddressBook As String = ""

    Public Property sAddressBook() As String
        Get
            Return m_sAddressBook
        End Get
        Set(ByVal Value As String)
            m_sAddressBook = Value
        End Set
    End Property

    Private Sub DisplayMessage2(ByRef sList As String)

        Try

            MsgBox(rm.GetString("InitDist1") & sList & rm.GetString("InitDist2"), MsgBoxStyle.OkOnly, Me.Text)


        Catch eEC1 As Exception
            MsgBox(sExceptIn & "DisplayMessage2: " & eEC1.Message)
        Finally

        End Try
    End Sub

    Private Sub DisableGUI()
        Me.cmdOK.Enabled = False
        Me.cmdCancel.Enabled = False
        Me.lstList.Enabled = False
    End Sub

    Private Sub ContinueNext()
        DisplayMessage2(FavDta.StringMain)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub PopulateFavorites()
        iRet = VARIABLE_INTEGER_INITIALVALUE

        iRet = GetFavoritesW(Me.sAddressBook, m_FavData)
        If iRet <> 0 Then
            If iRet <> VARIABLE_INTEGER_INITIALVALUE Then
                MsgBox(sFunctionErrIn & " [PopulateFavorites: " & iRet & "]", , sMainFormTitle)
            Else
                MsgBox(sNoSvrResponse & " [PopulateFavorites]", , sMainFormTitle)
            End If
        Else
            With m_FavData
                Dim iCount As Integer
                Dim iTotalNum As Integer
                ' For a zero-length array the upper bound is -1, so the loop adds no items.
                iTotalNum = .GetUpperBound(0)
                For iCount = 0 To iTotalNum
                    Dim lstItem As MultItem
                    ' Each item shows the description and keeps the sequence number as a string
                    ' key, which DoImportListInitial converts back to an integer.
                    lstItem = New MultItem(m_FavData(iCount).bstrDescription, CStr(m_FavData(iCount).lSeqNo))
                    Me.lstList.DisplayMember = "StringMain"
                    Me.lstList.Items.Add(lstItem)
                Next
            End With
        End If
    End Sub

    Private Sub DoImportListInitial()
        ' With no list chosen there is nothing to import, and the dialog stays as it is.
        If Me.lstList.SelectedItem Is Nothing Then Exit Sub
        iRet = VARIABLE_INTEGER_INITIALVALUE
        ' Marks in shared state that an initial distribution import is the current operation,
        ' before the call is made.
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_IMPORTINGLISTINITDIST
        If bDebugLog Then DebugTestPrint(Now & ":  iCurrentStateSource just set to " & _
                "EVENT_CURRENTSTATE_SOURCE_IMPORTINGLISTINITDIST = " & EVENT_CURRENTSTATE_SOURCE_IMPORTINGLISTINITDIST)
        Dim iListID As Integer
        FavDta = CType(Me.lstList.SelectedItem, MultItem)
        iListID = CInt(FavDta.StringKey)
        iRet = ImportLstInitialDistLstW(Me.sAddressBook, iListID)
        If iRet <> 0 Then
            If iRet <> VARIABLE_INTEGER_INITIALVALUE Then
                MsgBox(sFunctionErrIn & " [DoImportListInitial: " & iRet & "]", , sMainFormTitle)
            Else
                MsgBox(sNoSvrResponse & " [DoImportListInitial]", , sMainFormTitle)
            End If
            ' Setting DialogResult ends a modal dialog, so a failed import closes the form with
            ' Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            ' The controls stay disabled while the timer waits, so no second import or cancel can
            ' start.
            DisableGUI()
            Timer1.Start()
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmImportLstID_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        ' With the button's DialogResult set, Cancel closes the dialog without any code in its
        ' click handler.
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        PopulateFavorites()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        DoImportListInitial()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

    End Sub

    Private Sub frmImportLstID_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
                Help.ShowHelp(Me, sHelpFile, "maxpeer/Import_List_Initial_Distribution.htm")
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped before ContinueNext, so the closing message is shown only once.
        If bServerReady = True Then
            Timer1.Stop()
            ContinueNext()
        End If
    End Sub
End Class
