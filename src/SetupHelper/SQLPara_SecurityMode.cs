namespace SetupHelper
{
    public class SQLPara_SecurityMode : SQLPara
    {
        /// <summary>
        /// "SQL" is the only value setup takes: mixed mode, SQL logins beside Windows logins.
        /// </summary>
        public SQLPara_SecurityMode()
            : base(SQLParaDef.SECURITYMODE, "SQL", SQLParaCategory.DbEngine)
        {
        }
    }
}
