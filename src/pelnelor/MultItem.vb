Option Explicit On

#Region "CLASS: Multitem"

''' <summary>
''' 186 MultItem
''' 186    Access type:         Public
''' 186    Description:	        This class creates a generic multiitem object for the individual
''' 186                          UDAs, Camapigns, Products, Territories, Resellers and
''' 186                          Marketplaces.
''' 
''' </summary>
''' <remarks></remarks>
Public Class MultItem
    'the text of the multiitem
    Private m_sMain As String
    'the key from the WebOrders table
    Private m_sKey As String

    Property StringMain() As String
        Get
            Return m_sMain
        End Get
        Set(ByVal Value As String)
            m_sMain = Value
        End Set
    End Property

    ''' <summary>
    ''' The key and the text are independent, and nothing here checks that keys are unique or
    ''' non-empty.
    ''' </summary>
    Property StringKey() As String
        Get
            Return m_sKey
        End Get
        Set(ByVal Value As String)
            m_sKey = Value
        End Set
    End Property

    ''' <summary>
    ''' 203        New
    ''' 203    Access type:         Public
    ''' 203    Description:	        This method initializes the new object
    ''' 203    Parameter:           new_sStr As String
    ''' 203                         new_sKey As String
    ''' 
    ''' </summary>
    ''' <param name="new_sStr"></param>
    ''' <param name="new_sKey"></param>
    ''' <remarks></remarks>
    Sub New(Optional ByVal new_sStr As String = "", Optional ByVal new_sKey As String = "")
        ' Omitted arguments default to an empty string, so both properties return Nothing only
        ' if a caller assigns Nothing.
        m_sMain = new_sStr
        m_sKey = new_sKey
    End Sub
End Class
#End Region
