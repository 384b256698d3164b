using System;

namespace SetupHelper
{
    /// <summary>
    /// One SQL Server setup parameter, written as one setup.exe argument: "/NAME" without a value,
    /// "/NAME=value" with one, the value in quotes when it holds a space. Subclasses give a
    /// parameter its own value rules through ValueText; the base writes the raw value.
    /// </summary>
    public class SQLPara
    {
        private readonly string m_RawValue;
        private readonly bool m_HasValue;

        public SQLParaDef Parameter { get; private set; }

        public SQLParaCategory Category { get; private set; }

        protected SQLPara(SQLParaDef paraDef, string value, SQLParaCategory category)
        {
            Parameter = paraDef;
            Category = category;
            m_RawValue = value;
            m_HasValue = true;
        }

        protected SQLPara(SQLParaDef paraDef, SQLParaCategory category)
        {
            Parameter = paraDef;
            Category = category;
        }

        protected virtual string ValueText
        {
            get { return m_RawValue; }
        }

        public override string ToString()
        {
            if (!m_HasValue)
            {
                return "/" + Parameter;
            }
            string value = ValueText ?? "";
            if (value.Length == 0 || value.IndexOfAny(new char[] { ' ', '\t' }) >= 0)
            {
                // A backslash before the closing quote would escape it: double the trailing ones.
                int trailing = value.Length - value.TrimEnd('\\').Length;
                value = "\"" + value + new string('\\', trailing) + "\"";
            }
            return string.Format("/{0}={1}", Parameter, value);
        }

        /// <summary>
        /// Parses "/NAME" or "/NAME=value" (value possibly quoted); names ignore case and /Q, /QS
        /// stand for Quiet, QuietSimple. Returns null for a name that is not a SQLParaDef.
        /// </summary>
        public static SQLPara GetParameter(string item)
        {
            string text = item.TrimStart('/');
            string name = text;
            string value = null;
            int eq = text.IndexOf('=');
            if (eq >= 0)
            {
                name = text.Substring(0, eq);
                value = text.Substring(eq + 1);
                if (value.Length >= 2 && value.StartsWith("\"") && value.EndsWith("\""))
                {
                    value = value.Substring(1, value.Length - 2);
                    int trailing = value.Length - value.TrimEnd('\\').Length;
                    value = value.Substring(0, value.Length - trailing / 2);
                }
            }

            SQLParaDef paraDef;
            if (string.Compare(name, "Q", true) == 0)
            {
                paraDef = SQLParaDef.Quiet;
            }
            else if (string.Compare(name, "QS", true) == 0)
            {
                paraDef = SQLParaDef.QuietSimple;
            }
            else
            {
                string defName = Array.Find(Enum.GetNames(typeof(SQLParaDef)), n => string.Compare(n, name, true) == 0);
                if (defName == null)
                {
                    return null;
                }
                paraDef = (SQLParaDef)Enum.Parse(typeof(SQLParaDef), defName);
            }

            switch (paraDef)
            {
                case SQLParaDef.FEATURES:
                    return new SQLPara_Feature(value);
                case SQLParaDef.PRINTARGSONLY:
                    return new SQLPara_GeneralNoValue(paraDef, SQLParaCategory.Control);
                case SQLParaDef.TCPENABLED:
                    return new SQLPara_TcpEnabled(value);
                case SQLParaDef.NPENABLED:
                    return new SQLPara_NpEnabled(value);
                case SQLParaDef.FILESTREAMLEVEL:
                    return new SQLPara_FileStreamLevel(value);
                case SQLParaDef.RSSVCACCOUNT:
                    return new SQLPara_RsSvcAccount(value);
                case SQLParaDef.RSSVCStartupType:
                    return new SQLPara_RsSvcStartupType(value);
                case SQLParaDef.SKIPRULES:
                    return new SQLPara_SkipRules(value);
            }
            if (value == null)
            {
                return new SQLPara_GeneralNoValue(paraDef, GetCategory(paraDef));
            }
            return new SQLPara(paraDef, value, GetCategory(paraDef));
        }

        /// <summary>
        /// The category is the region of SQLParaDef that holds the parameter.
        /// </summary>
        private static SQLParaCategory GetCategory(SQLParaDef paraDef)
        {
            if (paraDef <= SQLParaDef.HIDECONSOLE || paraDef >= SQLParaDef.SKIPRULES)
                return SQLParaCategory.Control;
            if (paraDef <= SQLParaDef.AGTSVCSTARTUPTYPE)
                return SQLParaCategory.Agent;
            if (paraDef == SQLParaDef.BROWSERSVCSTARTUPTYPE)
                return SQLParaCategory.Browser;
            if (paraDef <= SQLParaDef.SQLSYSADMINACCOUNTS)
                return SQLParaCategory.DbEngine;
            if (paraDef <= SQLParaDef.FILESTREAMSHARENAME)
                return SQLParaCategory.FileStream;
            if (paraDef == SQLParaDef.FTSVCACCOUNT)
                return SQLParaCategory.FullText;
            if (paraDef == SQLParaDef.ISSVCACCOUNT)
                return SQLParaCategory.Integration;
            if (paraDef <= SQLParaDef.TCPENABLED)
                return SQLParaCategory.NetworkCfg;
            return SQLParaCategory.Reporting;
        }
    }
}
