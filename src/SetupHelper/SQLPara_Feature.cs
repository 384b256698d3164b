using System;
using System.Collections.Generic;

namespace SetupHelper
{
    public class SQLPara_Feature : SQLPara
    {
        public List<SQLFeature> Values { get; private set; }

        /// <summary>
        /// Takes a comma-separated list such as "SQLEngine,SSMS"; names ignore case, and names that
        /// are not a SQLFeature are left out.
        /// </summary>
        public SQLPara_Feature(string features)
            : base(SQLParaDef.FEATURES, features, SQLParaCategory.Control)
        {
            Values = new List<SQLFeature>();
            foreach (string item in (features ?? "").Split(','))
            {
                string name = Array.Find(Enum.GetNames(typeof(SQLFeature)), n => string.Compare(n, item.Trim(), true) == 0);
                if (name != null)
                {
                    Values.Add((SQLFeature)Enum.Parse(typeof(SQLFeature), name));
                }
            }
        }

        protected override string ValueText
        {
            get { return string.Join(",", Values); }
        }
    }
}
