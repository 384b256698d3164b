/*
 * Writes the setup ACTION argument by enum name, for example /ACTION=Install or /ACTION=Upgrade.
 */
namespace SetupHelper
{
    public class SQLPara_Action : SQLPara
    {
        public enum ValueDef
        {
            Install,
            Upgrade
        };

        public SQLPara_Action(ValueDef action)
            : base(SQLParaDef.ACTION, action.ToString(), SQLParaCategory.Control)
        {
        }
    }
}
