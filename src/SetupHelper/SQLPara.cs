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

        protected SQLPara(SQLParaDef paraDef, string value, SQLParaCategory category)
        {
            Parameter = paraDef;
            m_RawValue = value;
            m_HasValue = true;
        }

        protected SQLPara(SQLParaDef paraDef, SQLParaCategory category)
        {
            Parameter = paraDef;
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
        /// Parses "/NAME" or "/NAME=value"; names ignore case and /Q, /QS stand for Quiet, QuietSimple.
        /// Returns null for a name that is not a SQLParaDef, and for a FEATURES list with no known feature.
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
                    SQLPara_Feature features = new SQLPara_Feature(value);
                    return features.Values.Count > 0 ? features : null;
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
                return new SQLPara_GeneralNoValue(paraDef, SQLParaCategory.Control);
            }
            return new SQLPara(paraDef, value, SQLParaCategory.Control);
        }
    }
}
