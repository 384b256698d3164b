/*
 * Writes /INSTANCEID with the ID as given; a null, empty or spaced ID is quoted.
 */
namespace SetupHelper
{
    public class SQLPara_InstanceID : SQLPara
    {
        public SQLPara_InstanceID(string instanceId)
            : base(SQLParaDef.INSTANCEID, instanceId, SQLParaCategory.Control)
        {
        }
    }
}
