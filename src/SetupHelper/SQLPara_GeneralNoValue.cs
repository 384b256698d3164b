namespace SetupHelper
{
    /// <summary>
    /// Represents a value that may be inserted that is a non specific ; string,number etc. (if inserted its value would be left empty).
    /// Use this class to encapsulate usages that are common to all types. Avoid polluting individial parameters with general use 
    /// methods and so on. 
    /// </summary>
    public class SQLPara_GeneralNoValue : SQLPara
    {
        /// <summary>
        /// Adds no state of its own; the definition and category are passed unchanged to SQLPara.
        /// </summary>
        public SQLPara_GeneralNoValue(SQLParaDef paraDef, SQLParaCategory category)
            : base(paraDef, category)
        {
        }
    }
}
