/*
 * Setup parameter for the report server startup type. The text is parsed into StartupTypeDef
 * ignoring case, so "automatic" matches Automatic, and text that does not parse falls back to
 * Automatic. ValueText writes the member name.
 */
using System;

namespace SetupHelper
{
    public class SQLPara_RsSvcStartupType : SQLPara
    {
        public StartupTypeDef Value { get; set; }
        public SQLPara_RsSvcStartupType(string val)
            : base(SQLParaDef.RSSVCStartupType, val, SQLParaCategory.Reporting)
        {
            try
            {
                Value = (StartupTypeDef)Enum.Parse(typeof(StartupTypeDef), val, true);
            }
            catch
            {
                Value = StartupTypeDef.Automatic;
            }
        }
        public SQLPara_RsSvcStartupType()
            : this(StartupTypeDef.Automatic.ToString())
        {
        }
        protected override string ValueText
        {
            get
            {
                return Enum.GetName(typeof(StartupTypeDef), Value);
            }
        }
    }
}
