/*
 * Lists names for SQL Server setup: nine parameter categories, the setup parameters grouped into
 * matching regions, and the installable features. SQLParaDef member names are SQL Server setup
 * command-line parameter names such as ACTION, FEATURES and INSTANCENAME, and several keep mixed
 * case, e.g. Quiet, QuietSimple and RSSVCStartupType.
 */
using System.IO;

namespace SetupHelper
{
    /// <summary>
    /// Has one member per region in SQLParaDef, though the region names differ slightly; SKIPRULES
    /// and PRINTARGSONLY belong to no region.
    /// </summary>
    public enum SQLParaCategory
    {
        Control,
        Agent,
        Browser,
        DbEngine,
        FileStream,
        Integration,
        FullText,
        NetworkCfg,
        Reporting

    };

    //About parameters details, please refer to (EN)http://technet.microsoft.com/en-us/library/ms144259(v=sql.110).aspx
    //                                          (CH)http://msdn.microsoft.com/zh-cn/library/ms144259.aspx
    public enum SQLParaDef
    {       
        #region Control
        /// <summary>
        /// Values are implicit from 0 in declaration order, so inserting a member renumbers every
        /// later one.
        /// </summary>
        ACTION,                        
        IACCEPTSQLSERVERLICENSETERMS,
        ENU,
        FEATURES,
        INDICATEPROGRESS,
        INSTALLSHAREDDIR,
        INSTALLSHAREDWOWDIR,
        INSTANCEDIR,
        INSTANCEID,
        INSTANCENAME,
        Quiet,
        QuietSimple,
        HIDECONSOLE,
        #endregion


        #region Agent
        AGTSVCPASSWORD,
        AGTSVCSTARTUPTYPE,
        #endregion


        #region SQLBrowser
        BROWSERSVCSTARTUPTYPE,
        #endregion;

        #region DbEngine
        INSTALLSQLDATADIR,
        SAPWD,
        SECURITYMODE,
        SQLCOLLATION,
        ADDCURRENTUSERASSQLADMIN,
        SQLSVCACCOUNT,
        SQLSVCSTARTUPTYPE,
        SQLSYSADMINACCOUNTS,

        #endregion

        #region FileStream

        FILESTREAMLEVEL,
        FILESTREAMSHARENAME,
        #endregion

        #region FullText
        FTSVCACCOUNT,    //Full text

        #endregion

        #region Integration Service
        ISSVCACCOUNT,
        #endregion

        #region NetworkConfiguration
        NPENABLED,
        TCPENABLED,
        #endregion

        #region Reporting
        RSINSTALLMODE,
        RSSVCACCOUNT,
        RSSVCStartupType,
        #endregion

        SKIPRULES,             //SKIPRULES="RebootRequiredCheck"
        PRINTARGSONLY

    };

    //SQL options( order by building order):
    //SQLEngine
    //FullText
    //SSMS(Management Studio)
    //AS
    //RS
    //BIDS(Business Intelligence Development Studio)
    public enum SQLFeature
    {
        /// <summary>
        /// Implicit values 0 to 5 follow the same order as the list above.
        /// </summary>
        SQLEngine,
        FullText,
        SSMS,
        AS,
        RS,
        BIDS
    }
}
