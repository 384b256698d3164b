/*
 * Setup parameter naming the report server service account. A null or empty account, and the
 * parameterless constructor, both fall back to Helper.GetSystemAccountName. ValueText writes the
 * resolved account, not the raw constructor text.
 */
namespace SetupHelper
{
    public class SQLPara_RsSvcAccount : SQLPara
    {
        public string Account { get; set; }
        public SQLPara_RsSvcAccount()
            : this(Helper.GetSystemAccountName())
        {
        }
        public SQLPara_RsSvcAccount(string account)
            : base(SQLParaDef.RSSVCACCOUNT, account, SQLParaCategory.Reporting)
        {
            if (string.IsNullOrEmpty(account))
            {
                Account = Helper.GetSystemAccountName();
            }
            else
            {
                Account = account;
            }
        }
        protected override string ValueText
        {
            get
            {
                return Account;
            }
        }
    }
}
