namespace SetupHelper
{
    public class SQLPara_IsSvcAccount : SQLPara
    {
        /// <summary>
        /// Integration Services runs as the network service account unless the caller passes one.
        /// </summary>
        public SQLPara_IsSvcAccount()
            : base(SQLParaDef.ISSVCACCOUNT, Helper.GetNetworkServiceAccountName(), SQLParaCategory.Integration)
        {
        }
    }
}
