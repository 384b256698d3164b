/*
 * Writes /INSTANCENAME with the name as given; a null, empty or spaced name is quoted.
 */
namespace SetupHelper
{
    public class SQLPara_InstanceName : SQLPara
    {
        public SQLPara_InstanceName(string instanceName)
            : base(SQLParaDef.INSTANCENAME, instanceName, SQLParaCategory.Control)
        {
        }
    }
}
