/*
 * Setup parameter for the filestream level. The constructor parses the text as an integer and
 * falls back to EnableForSQL (1) when the text is not numeric. ValueText writes the stored level
 * as a number.
 */
using System;

namespace SetupHelper
{
    public class SQLPara_FileStreamLevel : SQLPara
    {
        public enum FileStreamLevelDef
        {
            Disable = 0,
            EnableForSQL = 1,
            EnableForSQLAndFile = 2,
            AllowRemoteClients = 3
        };
        private FileStreamLevelDef Level { get; set; }
        public SQLPara_FileStreamLevel(string level)
            : base(SQLParaDef.FILESTREAMLEVEL, level, SQLParaCategory.FileStream)
        {
            try
            {
                // A number outside the enum, such as "7", passes the cast unchanged and is written
                // as 7. Only text that Convert.ToInt32 rejects, such as "abc", reaches the
                // fallback.
                Level = (FileStreamLevelDef)Convert.ToInt32(level);
            }
            catch
            {
                Level = FileStreamLevelDef.EnableForSQL;
            }
        }
        public SQLPara_FileStreamLevel()
            : this("1")
        {
        }
        protected override string ValueText
        {
            get
            {
                return Convert.ToInt32(Level).ToString();
            }
        }
    }
}
