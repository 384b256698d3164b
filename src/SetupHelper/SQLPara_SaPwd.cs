using System;

namespace SetupHelper
{
    public class SQLPara_SaPwd : SQLPara
    {
        /// <summary>
        /// Mixed mode needs an sa password. Unless the caller passes /SAPWD, a new random one that
        /// meets the password policy (upper and lower case, digits, a symbol) is used.
        /// </summary>
        public SQLPara_SaPwd()
            : base(SQLParaDef.SAPWD, "Sa#" + Guid.NewGuid().ToString("N").Substring(0, 16) + "x9", SQLParaCategory.DbEngine)
        {
        }
    }
}
