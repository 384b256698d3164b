// Stands in for the synchronization server, a Windows service driven through its COM class
// MaxExchSvr (interop assembly MaxExchSvrLib), which cannot be had here. It keeps the server's
// state in a plain data file (DataFile.cs), checks logins against its users with the events
// component's Encrypt, and announces state changes, status, progress, sites and message boxes
// through the events component (001), as the server does. Only the members the server manager
// calls are here. Results: 0 success, 1 wrong password or login id, 2 unknown address book, list
// entry or file, 3 busy (not idle).
namespace MaxExchSvrLib
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Net.Sockets;
    using System.Threading;
    using MaxExchEventsLib;

    public class MaxExchSvr
    {
        private const int OK = 0, BadLogin = 1, NotFound = 2, Busy = 3;
        // CURRENTSTATE_ values of the server manager's Module1
        private const int Idle = 1, Paused = 2, Synchronizing = 4, ABMaintenance = 5, ImportInitialList = 6, MessageBox = 8, ABVerification = 10;
        // EVENT_CURRENTSTATE_SOURCE_ values of Module1, passed as the event id
        private const int SrcSync = 4, SrcPause = 2, SrcResume = 22, SrcImportList = 6, SrcABMaint = 5, SrcImportPacket = 7, SrcUnknown = -1;
        // DialogResult values FormResendWaitNext gives: Yes resend, No process next, Cancel wait
        private const int Resend = 6, ProcessNext = 7;

        private static readonly object Gate = new object();
        private static readonly HashSet<int> LoginIds = new HashSet<int>();
        private static readonly Random Ids = new Random();
        private static IMaxExchRaiseEvents events;
        private static int state = -1;
        private static int? response;
        private static string boxMsg = "";
        private static int boxButton, boxIcon, boxDefault;

        private static IMaxExchRaiseEvents Events
        {
            get { lock (Gate) { return events ?? (events = new MaxExchEventsClass()); } }
        }

        private static int State
        {
            get { lock (Gate) { return state < 0 ? (state = DataFile.GetInt("server", "state", Idle)) : state; } }
        }

        private static void SetState(int source, int value)
        {
            lock (Gate) { state = value; }
            Events.RaiseEvent_CurrentState(source, value);
        }

        private static bool LoggedIn(int id)
        {
            lock (Gate) { return LoginIds.Contains(id); }
        }

        private static string Book(string name)
        {
            return DataFile.AddressBookPrefix + name;
        }

        private static bool BookExists(string name)
        {
            return DataFile.Sections(DataFile.AddressBookPrefix).Any(b => string.Equals(b, name, StringComparison.OrdinalIgnoreCase));
        }

        private static int Int(string[] row, int index)
        {
            int value;
            return row.Length > index && int.TryParse(row[index], out value) ? value : 0;
        }

        private static string Str(string[] row, int index)
        {
            return row.Length > index ? row[index] : "";
        }

        /// <summary>The user's password, encrypted through the events component, is what the client sends.</summary>
        private static bool PasswordOk(string sUser, string sPsw)
        {
            string password = DataFile.Get("users", sUser ?? "", null), encrypted;
            if (password == null) return false;
            Events.Encrypt(password, out encrypted);
            return encrypted == sPsw;
        }

        // ---- login and state

        public int Login(string sUser, string sPsw, ref int lLoginId)
        {
            if (!PasswordOk(sUser, sPsw)) return BadLogin;
            lock (Gate)
            {
                do { lLoginId = Ids.Next(1, int.MaxValue); } while (!LoginIds.Add(lLoginId));
            }
            return OK;
        }

        public int GetCurrentState(ref int lState)
        {
            lState = State;
            return OK;
        }

        public int GetServerType(int lLoginId, ref int lServerType)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lServerType = DataFile.GetInt("server", "type");
            return OK;
        }

        public int GetLogFilePath(int lLoginId, ref string sPath)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sPath = DataFile.Get("server", "logpath");
            return OK;
        }

        public int GetMachineName(int lLoginId, ref string sName)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sName = Environment.MachineName;
            return OK;
        }

        public int GetIsRunningTimeout(int lLoginId, ref long lInterval)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lInterval = DataFile.GetInt("server", "isrunningtimeout");
            return OK;
        }

        public int GetDbVersion(int lLoginId, ref string sVersion)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sVersion = DataFile.Get("server", "dbversion");
            return OK;
        }

        public int GetDatabaseDescription(int lLoginId, ref string sDatabase)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sDatabase = DataFile.Get("server", "database", DataFile.Sections(DataFile.AddressBookPrefix).FirstOrDefault() ?? "");
            return OK;
        }

        public bool ValidServerSettings(int lLoginId)
        {
            return LoggedIn(lLoginId) && DataFile.Sections(DataFile.AddressBookPrefix).Any()
                && (DataFile.Get("ftp", "address") != "" || DataFile.Get("http", "address") != "");
        }

        public int GetSaveToDisk(int lLoginId, ref bool bSaveToDisk)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            bSaveToDisk = DataFile.GetBool("server", "savetodisk");
            return OK;
        }

        public int SetSaveToDisk(int lLoginId, bool bSaveToDisk)
        {
            return Put(lLoginId, "server", "savetodisk", bSaveToDisk);
        }

        public int GetProcessRefreshOnly(int lLoginId, ref bool bRefrOnly)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            bRefrOnly = DataFile.GetBool("server", "refreshonly");
            return OK;
        }

        public int SetProcessRefreshOnly(int lLoginId, bool bRefrOnly)
        {
            return Put(lLoginId, "server", "refreshonly", bRefrOnly);
        }

        private static int Put(int lLoginId, string section, params object[] keysAndValues)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            for (int i = 0; i < keysAndValues.Length; i += 2) DataFile.Set(section, (string)keysAndValues[i], keysAndValues[i + 1]);
            return OK;
        }

        // ---- address books

        public int GetSynchronizedAddressBooks(int lLoginId, string sUser, string sPassword, ref SynchronizedDatabaseData[] udtDatabases)
        {
            if (!LoggedIn(lLoginId) || !PasswordOk(sUser, sPassword)) return BadLogin;
            udtDatabases = DataFile.Sections(DataFile.AddressBookPrefix).Select(n => new SynchronizedDatabaseData { bstrName = n }).ToArray();
            return OK;
        }

        public int GetSynchronizedAddressBookInfo(int lLoginId, string sAddressBook, ref string sSncAB, ref string sSncDb, ref int lSncABID, ref string sSncAddr, ref string sSncRems)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddressBook)) return NotFound;
            string book = Book(sAddressBook);
            sSncAB = sAddressBook;
            sSncDb = DataFile.Get(book, "dsn");
            lSncABID = DataFile.GetInt(book, "id");
            sSncAddr = DataFile.Get(book, "server");
            sSncRems = string.Join(", ", DataFile.Rows(book, "connected").Select(r => r[0]));
            return OK;
        }

        public int GetSites(int lLoginId, string sAddressBook, ref SiteData[] udtSites)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddressBook)) return NotFound;
            udtSites = DataFile.Rows(Book(sAddressBook), "site").Select(r => new SiteData { bstrSiteName = r[0], lSiteTeamId = Int(r, 1) }).ToArray();
            return OK;
        }

        public int GetConnectedSites(int lLoginId, string sAddressBook, ref ConnectedSiteData[] udtConnSites)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddressBook)) return NotFound;
            udtConnSites = DataFile.Rows(Book(sAddressBook), "connected").Select(r => new ConnectedSiteData
            {
                bstrSiteName = r[0], lAddressBookID = Int(r, 1), lTransportType = Int(r, 2), lDirection = Int(r, 3)
            }).ToArray();
            return OK;
        }

        public int GetFavorites(int lLoginId, string sAddressBook, ref FavoriteData[] udtFavorites)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddressBook)) return NotFound;
            udtFavorites = DataFile.Rows(Book(sAddressBook), "favorite").Select(r => new FavoriteData { lSeqNo = Int(r, 0), bstrDescription = Str(r, 1) }).ToArray();
            return OK;
        }

        public int GetRemoteSynchronizedAddressBook(int lLoginId, string sAddressBook, ref SynchronizedAddrBookData[] udtAddrBooks)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddressBook)) return NotFound;
            udtAddrBooks = DataFile.Rows(Book(sAddressBook), "synchronized").Select(r => new SynchronizedAddrBookData
            {
                bstrAddressBook = r[0], bstrTransportType = Str(r, 1), bstrAddressBookId = Str(r, 2),
                bstrAddress = Str(r, 3), bstrAddress2 = Str(r, 4), lPort = Int(r, 5), lPort2 = Int(r, 6)
            }).ToArray();
            return OK;
        }

        /// <summary>
        /// A synchronized address book's transport is kept in its synchronized= row (address, address2,
        /// ports and, as an eighth field, the encrypted password). The row is found by its address book
        /// id (hex) in the named address book, or in any address book for an empty name.
        /// </summary>
        public int SetTransportAddress(int lLoginId, string sAddressBook, int lAddrBkId, int lAddrType, string sAddress, string sAddress2, string sPwd)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            return ChangeSynchronized(sAddressBook, lAddrBkId, r => { r[3] = sAddress; r[4] = sAddress2; r[7] = sPwd; });
        }

        public int GetTransportAddress(int lLoginId, string sAddressBook, int lAddrBkId, int lAddrType, ref string sAddress, ref string sAddress2, ref string sPwd)
        {
            string book;
            int index;
            string[] row;
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!FindSynchronized(sAddressBook, lAddrBkId, out book, out index, out row)) return NotFound;
            sAddress = row[3];
            sAddress2 = row[4];
            sPwd = row[7];
            return OK;
        }

        // The synchronized address book of the last transport call: SetFtpPort and SetFtpPort2 name none.
        private static string transportBook;
        private static int transportId;

        /// <summary>
        /// Finds the synchronized row (padded to eight fields) and makes it the one SetFtpPort and
        /// SetFtpPort2 change.
        /// </summary>
        private static bool FindSynchronized(string sAddressBook, int lAddrBkId, out string book, out int index, out string[] row)
        {
            int id;
            foreach (string name in string.IsNullOrEmpty(sAddressBook) ? DataFile.Sections(DataFile.AddressBookPrefix).ToArray() : new[] { sAddressBook })
            {
                List<string[]> rows = DataFile.Rows(Book(name), "synchronized");
                int found = rows.FindIndex(r => int.TryParse(Str(r, 2), System.Globalization.NumberStyles.HexNumber, null, out id) && id == lAddrBkId);
                if (found < 0) continue;
                book = name;
                index = found;
                row = Enumerable.Range(0, 8).Select(f => Str(rows[found], f)).ToArray();
                lock (Gate) { transportBook = book; transportId = lAddrBkId; }
                return true;
            }
            book = null;
            index = -1;
            row = null;
            return false;
        }

        /// <summary>Applies change to the synchronized row and writes it back.</summary>
        private static int ChangeSynchronized(string sAddressBook, int lAddrBkId, Action<string[]> change)
        {
            string book;
            int index;
            string[] row;
            if (!FindSynchronized(sAddressBook, lAddrBkId, out book, out index, out row)) return NotFound;
            change(row);
            DataFile.SetRow(Book(book), "synchronized", index, string.Join("|", row));
            return OK;
        }

        private static int SetSynchronizedPort(int lLoginId, int field, int lPort)
        {
            string book;
            int id;
            if (!LoggedIn(lLoginId)) return BadLogin;
            lock (Gate) { book = transportBook; id = transportId; }
            if (book == null) return NotFound;
            return ChangeSynchronized(book, id, r => r[field] = lPort.ToString());
        }

        // ---- options

        public int GetLoggingOpts(int lLoginId, ref bool bSvrActivity, ref bool bPckSummary, ref int lDetail, ref int lSummaryDetail)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            bSvrActivity = DataFile.GetBool("logging", "activity");
            bPckSummary = DataFile.GetBool("logging", "summary");
            lDetail = DataFile.GetInt("logging", "detail");
            lSummaryDetail = DataFile.GetInt("logging", "summarydetail");
            return OK;
        }

        public int SetLoggingOpts(int lLoginId, bool bSvrActivity, bool bPckSummary, int lDetail, int lSummaryDetail)
        {
            return Put(lLoginId, "logging", "activity", bSvrActivity, "summary", bPckSummary, "detail", lDetail, "summarydetail", lSummaryDetail);
        }

        public int GetEmailType(int lLoginId, ref int lEmailType, ref string sLoginId, ref string sPassword)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lEmailType = DataFile.GetInt("email", "type");
            sLoginId = DataFile.Get("email", "login");
            sPassword = DataFile.Get("email", "password");
            return OK;
        }

        public int SetEmailType(int lLoginId, int lEmailType, string sLoginId, string sPassword)
        {
            return Put(lLoginId, "email", "type", lEmailType, "login", sLoginId, "password", sPassword);
        }

        public int GetEmailOpts(int lLoginId, ref int lMaxPckSize, ref bool bPartialPckWarn, ref bool b7BitIntFormat)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lMaxPckSize = DataFile.GetInt("email", "maxpacketsize");
            bPartialPckWarn = DataFile.GetBool("email", "partialwarning");
            b7BitIntFormat = DataFile.GetBool("email", "sevenbit");
            return OK;
        }

        public int SetEmailOpts(int lLoginId, int lMaxPckSize, bool bPartialPckWarn, bool b7BitIntFormat)
        {
            return Put(lLoginId, "email", "maxpacketsize", lMaxPckSize, "partialwarning", bPartialPckWarn, "sevenbit", b7BitIntFormat);
        }

        public int GetAddressBookMaintSched(int lLoginId, ref bool bABMSchOn, ref int lDayOfWeek, ref int lHour, ref int lMinute)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            bABMSchOn = DataFile.GetBool("abmaint", "scheduled");
            lDayOfWeek = DataFile.GetInt("abmaint", "day", 1);
            lHour = DataFile.GetInt("abmaint", "hour");
            lMinute = DataFile.GetInt("abmaint", "minute");
            return OK;
        }

        public int SetAddressBookMaintSched(int lLoginId, bool bABMSchOn, int lDayOfWeek, int lHour, int lMinute)
        {
            return Put(lLoginId, "abmaint", "scheduled", bABMSchOn, "day", lDayOfWeek, "hour", lHour, "minute", lMinute);
        }

        public int GetAddressBookMaintSettings(int lLoginId, ref bool bABMaintOnRefresh, ref bool bMaintPacs, ref int lSiteId, ref bool bJustThisSite, ref bool bAllowVerifyDRBOnProcess, ref bool bVerifyDRBOnProcess)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            bABMaintOnRefresh = DataFile.GetBool("abmaint", "onrefresh");
            bMaintPacs = DataFile.GetBool("abmaint", "maintpacs");
            lSiteId = DataFile.GetInt("abmaint", "siteid");
            bJustThisSite = DataFile.GetBool("abmaint", "justthissite");
            bAllowVerifyDRBOnProcess = DataFile.GetBool("abmaint", "allowverifyonprocess");
            bVerifyDRBOnProcess = DataFile.GetBool("abmaint", "verifyonprocess");
            return OK;
        }

        public int SetAddressBookMaintSettings(int lLoginId, bool bABMaintOnRefresh, bool bMaintPacs, int lSiteId, bool bJustThisSite, bool bVerifyDRBOnProcess)
        {
            return Put(lLoginId, "abmaint", "onrefresh", bABMaintOnRefresh, "maintpacs", bMaintPacs, "siteid", lSiteId,
                "justthissite", bJustThisSite, "verifyonprocess", bVerifyDRBOnProcess);
        }

        // ---- timing: processing type 1 manual, 2 simultaneous, 3 independent; a schedule is hour|minute|second|interval|units

        public int GetProcessingType(int lLoginId, ref int lProcessingType)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lProcessingType = DataFile.GetInt("timing", "processingtype", 1);
            return OK;
        }

        private int GetSched(int lLoginId, string key, ref int h, ref int m, ref int s, ref int interval, ref int units)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            string[] row = DataFile.Rows("timing", key).FirstOrDefault() ?? new string[0];
            h = Int(row, 0); m = Int(row, 1); s = Int(row, 2); interval = Int(row, 3); units = Int(row, 4);
            return OK;
        }

        private static string Sched(int h, int m, int s, int interval, int units)
        {
            return string.Join("|", h, m, s, interval, units);
        }

        public int GetSyncProcessSched(int lLoginId, ref int lHour, ref int lMinute, ref int lSecond, ref int lInterval, ref int lUnits)
        {
            return GetSched(lLoginId, "process", ref lHour, ref lMinute, ref lSecond, ref lInterval, ref lUnits);
        }

        public int GetSyncTransportSched(int lLoginId, ref int lHour, ref int lMinute, ref int lSecond, ref int lInterval, ref int lUnits)
        {
            return GetSched(lLoginId, "transport", ref lHour, ref lMinute, ref lSecond, ref lInterval, ref lUnits);
        }

        public int SetSyncProcessSched(int lLoginId, int lHour, int lMinute, int lSecond, int lInterval, int lUnits)
        {
            return Put(lLoginId, "timing", "process", Sched(lHour, lMinute, lSecond, lInterval, lUnits));
        }

        public int SetSyncTransportSched(int lLoginId, int lHour, int lMinute, int lSecond, int lInterval, int lUnits)
        {
            return Put(lLoginId, "timing", "transport", Sched(lHour, lMinute, lSecond, lInterval, lUnits));
        }

        public int SetToManualProcessing(int lLoginId)
        {
            return Put(lLoginId, "timing", "processingtype", 1);
        }

        public int SetSimultaneousProcessing(int lLoginId, int lHour, int lMinute, int lSecond, int lInterval, int lUnits)
        {
            string sched = Sched(lHour, lMinute, lSecond, lInterval, lUnits);
            return Put(lLoginId, "timing", "processingtype", 2, "process", sched, "transport", sched);
        }

        public int SetIndependentProcessing(int lLoginId, int lHour_Proc, int lMinute_Proc, int lSecond_Proc, int lInterval_Proc, int lUnits_Proc,
            int lHour_Tr, int lMinute_Tr, int lSecond_Tr, int lInterval_Tr, int lUnits_Tr)
        {
            return Put(lLoginId, "timing", "processingtype", 3, "process", Sched(lHour_Proc, lMinute_Proc, lSecond_Proc, lInterval_Proc, lUnits_Proc),
                "transport", Sched(lHour_Tr, lMinute_Tr, lSecond_Tr, lInterval_Tr, lUnits_Tr));
        }

        // ---- FTP and HTTP

        public int GetFTPSettings(int lLoginId, ref string sAddress, ref string sAddress2, ref string sAddressBookId, ref string sEncryptedPwd, ref int lMainPort, ref int lSecondaryPort)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sAddress = DataFile.Get("ftp", "address");
            sAddress2 = DataFile.Get("ftp", "address2");
            sAddressBookId = DataFile.Get("ftp", "addressbookid");
            sEncryptedPwd = DataFile.Get("ftp", "password");
            lMainPort = DataFile.GetInt("ftp", "port", 21);
            lSecondaryPort = DataFile.GetInt("ftp", "port2", 21);
            return OK;
        }

        public int SetFTPSettings(int lLoginId, string sAddress, string sAddress2, string sAddressBookId, string sEncryptedPwd, int lMainPort, int lSecondaryPort)
        {
            return Put(lLoginId, "ftp", "address", sAddress, "address2", sAddress2, "addressbookid", sAddressBookId,
                "password", sEncryptedPwd, "port", lMainPort, "port2", lSecondaryPort);
        }

        public int SetFtpPort(int lLoginId, int lPort)
        {
            return SetSynchronizedPort(lLoginId, 5, lPort);
        }

        public int SetFtpPort2(int lLoginId, int lPort)
        {
            return SetSynchronizedPort(lLoginId, 6, lPort);
        }

        public int GetHttpSettings(int lLoginId, ref string sAddress, ref string sAddressBookId, ref string sEncryptedPwd)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            sAddress = DataFile.Get("http", "address");
            sAddressBookId = DataFile.Get("http", "addressbookid");
            sEncryptedPwd = DataFile.Get("http", "password");
            return OK;
        }

        public int SetHttpSettings(int lLoginId, string sAddress, string sAddressBookId, string sEncryptedPwd)
        {
            return Put(lLoginId, "http", "address", sAddress, "addressbookid", sAddressBookId, "password", sEncryptedPwd);
        }

        /// <summary>
        /// Connects to the address and port (3 s at most) and reads the greeting: 2 when that fails or is
        /// no FTP greeting, 1 when the password is not the FTP password set, 3 when the address book id
        /// names no address book, else 0 (FTPTEST_ERR_ codes of FrmTestFtp).
        /// </summary>
        public int TestFTPConnection(int lLoginId, string sAddress, int lPort, string sEncryptedPassword, int lServerMode, string sAddressBookId)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            try
            {
                using (var client = new TcpClient())
                {
                    if (!client.ConnectAsync(sAddress, lPort).Wait(3000)) return 2;
                    var stream = client.GetStream();
                    stream.ReadTimeout = 3000;
                    var buffer = new byte[512];
                    int read = stream.Read(buffer, 0, buffer.Length);
                    if (!System.Text.Encoding.ASCII.GetString(buffer, 0, read).StartsWith("220")) return 2;
                }
            }
            catch (Exception)
            {
                return 2;
            }
            string password = DataFile.Get("ftp", "password");
            if (password != "" && password != sEncryptedPassword) return 1;
            if (!string.IsNullOrEmpty(sAddressBookId)
                && !DataFile.Sections(DataFile.AddressBookPrefix).Any(b => DataFile.GetInt(Book(b), "id").ToString("X") == sAddressBookId.Trim().ToUpperInvariant()))
                return 3;
            return OK;
        }

        // ---- work announced through the events component

        public int Pause(int lLoginId)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            SetState(SrcPause, Paused);
            Events.RaiseEvent_Status(SrcPause, "Server paused");
            return OK;
        }

        public int Resume(int lLoginId)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            SetState(SrcResume, Idle);
            Events.RaiseEvent_Status(SrcResume, "Server resumed");
            return OK;
        }

        public int GetMessageBoxInfo(int lLoginId, ref string sMsg, ref int lButton, ref int lIcon, ref int lDefaultButton)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lock (Gate) { sMsg = boxMsg; lButton = boxButton; lIcon = boxIcon; lDefaultButton = boxDefault; }
            return OK;
        }

        public int MessageBoxResponse(int lLoginId, int lResponse)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            lock (Gate)
            {
                if (state != MessageBox) return NotFound;
                response = lResponse;
                Monitor.PulseAll(Gate);
            }
            return OK;
        }

        /// <summary>Opens a message box at the clients (Yes/No/Cancel, exclamation, first button) and waits for the answer.</summary>
        private static int Ask(int source, string message)
        {
            int before = State;
            lock (Gate) { response = null; boxMsg = message; boxButton = 3; boxIcon = 48; boxDefault = 0; }
            SetState(source, MessageBox);
            Events.RaiseEvent_OpenMessageBox(source, message, 3, 48, 0);
            int answer;
            lock (Gate)
            {
                while (response == null) Monitor.Wait(Gate);
                answer = response.Value;
            }
            Events.RaiseEvent_CloseMessageBox(source, answer);
            SetState(source, before);
            return answer;
        }

        /// <summary>Starts work on a thread of its own, as the service does, once the server is idle; an empty name is every address book in turn.</summary>
        private static int Start(int lLoginId, string sAddressBook, int source, int busyState, Action<string, string> work)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            List<string> names = string.IsNullOrEmpty(sAddressBook) ? DataFile.Sections(DataFile.AddressBookPrefix).ToList() : new List<string> { sAddressBook };
            if (!names.All(BookExists)) return NotFound;
            lock (Gate)
            {
                if (State != Idle) return Busy;
                state = busyState;
            }
            Events.RaiseEvent_CurrentState(source, busyState);
            var thread = new Thread(() =>
            {
                try { foreach (string name in names) work(Book(name), name); }
                catch (Exception ex) { Events.RaiseEvent_Status(source, ex.Message); }
                finally { SetState(source, Idle); }
            });
            thread.IsBackground = true;
            thread.Start();
            return OK;
        }

        /// <summary>Walks the address book's sites, one packet each, announcing site and progress.</summary>
        private static void ProcessSites(int source, string book, string name, int siteTeamId, string key)
        {
            List<string[]> sites = DataFile.Rows(book, "site").Where(r => siteTeamId == 0 || Int(r, 1) == siteTeamId).ToList();
            int packet = DataFile.GetInt(book, "nextpacket", 1);
            for (int i = 0; i < sites.Count; i++)
            {
                Events.RaiseEvent_ProcessSiteInfo(source, name, sites[i][0], Int(sites[i], 1), packet++);
                Events.RaiseEvent_Progress(source, (i + 1) * 100 / sites.Count);
            }
            if (key == "lastsync") DataFile.Set(book, "nextpacket", packet);
            DataFile.Set(book, key, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));
        }

        /// <summary>Synchronizes an address book. Where missingpacket names a packet, the clients choose: resend it, wait for it, or process the next one.</summary>
        public int Sync(int lLoginId, string sAddress)
        {
            return Start(lLoginId, sAddress, SrcSync, Synchronizing, (book, name) =>
            {
                Events.RaiseEvent_Status(SrcSync, "Synchronizing " + name);
                int missing = DataFile.GetInt(book, "missingpacket");
                if (missing > 0)
                {
                    string[] site = DataFile.Rows(book, "site").FirstOrDefault() ?? new string[0];
                    Events.RaiseEvent_ProcessSiteInfo(SrcSync, name, Str(site, 0), Int(site, 1), missing);
                    int answer = Ask(SrcSync, "Packet no. " + missing + " of " + name + " has not arrived. Resend it, wait for it, or process the next packet (no. " + (missing + 1) + ")?");
                    if (answer != ProcessNext)
                    {
                        Events.RaiseEvent_Status(SrcSync, answer == Resend ? "Resend of packet no. " + missing + " requested" : "Waiting for packet no. " + missing);
                        return;
                    }
                    DataFile.Set(book, "missingpacket", 0);
                    DataFile.Set(book, "nextpacket", missing + 1);
                }
                ProcessSites(SrcSync, book, name, 0, "lastsync");
                Events.RaiseEvent_Status(SrcSync, "Synchronization of " + name + " complete");
            });
        }

        public int AddressBookMaintenance(int lLoginId, string sAddress, int lSiteTeamId)
        {
            return Start(lLoginId, sAddress, SrcABMaint, ABMaintenance, (book, name) =>
            {
                Events.RaiseEvent_Status(SrcABMaint, "Address book maintenance of " + sAddress);
                ProcessSites(SrcABMaint, book, sAddress, lSiteTeamId, "lastmaintenance");
                Events.RaiseEvent_Status(SrcABMaint, "Address book maintenance of " + sAddress + " complete");
            });
        }

        /// <summary>
        /// Verifies an address book while the server is in the verification state: every connected site is one of its
        /// sites, and no packet is missing. lOptions 1 only verifies; 0 also recovers, asking for a resend of a missing
        /// packet. The outcome is the report; the time is kept as lastverification.
        /// </summary>
        public int VerifyAddressBook(int lLoginId, string sAddress, int lOptions, ref string sOutcome)
        {
            if (!LoggedIn(lLoginId)) return BadLogin;
            if (!BookExists(sAddress)) return NotFound;
            lock (Gate)
            {
                if (State != Idle) return Busy;
                state = ABVerification;
            }
            Events.RaiseEvent_CurrentState(SrcUnknown, ABVerification);
            string book = Book(sAddress);
            var sites = DataFile.Rows(book, "site").Select(r => r[0]).ToList();
            var report = new List<string> { "Address book " + sAddress + ": " + sites.Count + " sites, "
                + DataFile.Rows(book, "connected").Count + " connected sites, " + DataFile.Rows(book, "synchronized").Count + " synchronized address books." };
            report.AddRange(DataFile.Rows(book, "connected").Where(r => !sites.Contains(r[0])).Select(r => "Connected site " + r[0] + " is not a site of the address book."));
            int missing = DataFile.GetInt(book, "missingpacket");
            if (missing > 0) report.Add("Packet no. " + missing + " is missing." + (lOptions == 0 ? " Its resend has been requested." : ""));
            if (report.Count == 1) report.Add("No errors found.");
            DataFile.Set(book, "lastverification", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));
            sOutcome = string.Join(Environment.NewLine, report);
            SetState(SrcUnknown, Idle);
            return OK;
        }

        public int ImportLstInitialDistLst(int lLoginId, string sAddress, int lSeqNo)
        {
            string[] favorite = BookExists(sAddress) ? DataFile.Rows(Book(sAddress), "favorite").FirstOrDefault(r => Int(r, 0) == lSeqNo) : null;
            if (LoggedIn(lLoginId) && favorite == null) return NotFound;
            return Start(lLoginId, sAddress, SrcImportList, ImportInitialList, (book, name) =>
            {
                Events.RaiseEvent_Status(SrcImportList, "Importing list " + Str(favorite, 1) + " into " + sAddress);
                ProcessSites(SrcImportList, book, sAddress, 0, "lastimport");
                Events.RaiseEvent_Status(SrcImportList, "Import of list " + Str(favorite, 1) + " complete");
            });
        }

        public int ImportPacket(int lLoginId, string sAddressBook, string sPackPath)
        {
            if (LoggedIn(lLoginId) && !System.IO.File.Exists(sPackPath)) return NotFound;
            return Start(lLoginId, sAddressBook, SrcImportPacket, Synchronizing, (book, name) =>
            {
                Events.RaiseEvent_Status(SrcImportPacket, "Importing packet " + sPackPath);
                Events.RaiseEvent_Progress(SrcImportPacket, 100);
                DataFile.Set(book, "lastpacket", System.IO.Path.GetFileName(sPackPath));
                Events.RaiseEvent_Status(SrcImportPacket, "Packet " + System.IO.Path.GetFileName(sPackPath) + " imported");
            });
        }
    }
}
