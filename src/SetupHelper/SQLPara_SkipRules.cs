/*
 * Setup parameter naming the rules to skip. Null or empty input, which both installs in
 * SQLExprHelper pass, becomes "RebootRequiredCheck". ValueText returns the resolved value.
 */
namespace SetupHelper
{
    public class SQLPara_SkipRules : SQLPara
    {
        public string Value { get; set; }
        public SQLPara_SkipRules(string val)
            : base(SQLParaDef.SKIPRULES, val, SQLParaCategory.Control)
        {
            if (string.IsNullOrEmpty(val))
            {
                Value = "RebootRequiredCheck";
            }
            else
            {
                Value = val;
            }
        }
        protected override string ValueText
        {
            get
            {
                return Value;
            }
        }
    }
}
