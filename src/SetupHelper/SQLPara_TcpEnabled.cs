/*
 * Setup parameter that turns TCP on or off. The exact text "1" gives Enable, and any other text,
 * such as "Enable" or "0", gives Disable. ValueText writes the enum's number, 1 or 0, and the
 * parameterless constructor enables it.
 */
using System;

namespace SetupHelper
{
    public class SQLPara_TcpEnabled : SQLPara
    {
        public enum ValueDef
        {
            Disable = 0,
            Enable = 1
        };
        public ValueDef Value { get; set; }
        public SQLPara_TcpEnabled(string val)
            : base(SQLParaDef.TCPENABLED, val, SQLParaCategory.NetworkCfg)
        {
            if (val == "1")
            {
                Value = ValueDef.Enable;
            }
            else
            {
                Value = ValueDef.Disable;
            }
        }
        public SQLPara_TcpEnabled()
            : this("1")
        {
        }
        protected override string ValueText
        {
            get
            {
                return Convert.ToInt32(Value).ToString();
            }
        }
    }
}
