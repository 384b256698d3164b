/*
 * Writes /ADDCURRENTUSERASSQLADMIN=True; the constructor takes no value, so it cannot write False.
 */
namespace SetupHelper
{
    public class SQLPara_AddCurrentUserAsSQLAdmin : SQLPara
    {
        public SQLPara_AddCurrentUserAsSQLAdmin()
            : base(SQLParaDef.ADDCURRENTUSERASSQLADMIN, "True", SQLParaCategory.DbEngine)
        {
        }
    }
}
