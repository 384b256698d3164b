namespace SetupHelper
{
    public class SQLPara_SQLSvcAccount : SQLPara
    {
        /// <summary>
        /// The engine runs as the system account, the account the report server's database rights
        /// are granted to.
        /// </summary>
        public SQLPara_SQLSvcAccount()
            : base(SQLParaDef.SQLSVCACCOUNT, Helper.GetSystemAccountName(), SQLParaCategory.DbEngine)
        {
        }
    }
}
