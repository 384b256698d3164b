/*
 * Writes /SQLSVCSTARTUPTYPE with the text of StartupTypeDef.Automatic; no other startup type is
 * offered.
 */
namespace SetupHelper
{
    public class SQLPara_SQLSvcStartupType : SQLPara
    {
        public SQLPara_SQLSvcStartupType()
            : base(SQLParaDef.SQLSVCSTARTUPTYPE, StartupTypeDef.Automatic.ToString(), SQLParaCategory.DbEngine)
        {
        }
    }
}
