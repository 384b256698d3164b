// Stands in for the record types (COM structs) of the synchronization server's type library, as
// the server manager's forms read them.
namespace MaxExchSvrLib
{
    /// <summary>A site of an address book (frmABMaint).</summary>
    public struct SiteData
    {
        public string bstrSiteName;
        public int lSiteTeamId;
    }

    /// <summary>A site connected to an address book (frmConnSites); transport 4, 5, 7 or 8, direction 0 outgoing, 1 incoming.</summary>
    public struct ConnectedSiteData
    {
        public string bstrSiteName;
        public int lAddressBookID;
        public int lTransportType;
        public int lDirection;
    }

    /// <summary>A favourite initial distribution list (frmImportLstID).</summary>
    public struct FavoriteData
    {
        public string bstrDescription;
        public int lSeqNo;
    }

    /// <summary>A remote address book synchronized with an address book (FrmSynchedFolders).</summary>
    public struct SynchronizedAddrBookData
    {
        public string bstrAddressBook;
        public string bstrTransportType;
        public string bstrAddressBookId;
        public string bstrAddress;
        public string bstrAddress2;
        public int lPort;
        public int lPort2;
    }

    /// <summary>An address book (database) the server synchronizes (DialogSelectAddressBook, DlgProcessAddressBook).</summary>
    public struct SynchronizedDatabaseData
    {
        public string bstrName;
    }
}
