/*
 * Checks how setup parameters are parsed from "/NAME=value" text, rebuilt as command-line
 * arguments and merged with defaults. GetParameter returns a typed parameter object, or null for
 * an unknown name, and its ToString is what GetSetupArgs joins into the final argument string. A
 * last test calls FileHelper.CopyFile directly to check its return codes.
 */
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace SetupHelper.Tests
{
    public class RuleTests
    {
        /// <summary>
        /// The cases trace the rewrites. A trailing backslash is doubled inside added quotes so the
        /// closing quote stays a quote. Feature names take their canonical casing and unknown ones
        /// are dropped. A non-numeric TCPENABLED becomes 0, and /Q expands to /Quiet.
        /// </summary>
        [Theory]
        [InlineData("/INSTALLSHAREDDIR=C:\\Program Files\\", "/INSTALLSHAREDDIR=\"C:\\Program Files\\\\\"")]
        [InlineData("/features=sqlengine,SSMS,NoSuch", "/FEATURES=SQLEngine,SSMS")]
        [InlineData("/TCPENABLED=yes", "/TCPENABLED=0")]
        [InlineData("/Q", "/Quiet")]
        [InlineData("/IACCEPTSQLSERVERLICENSETERMS", "/IACCEPTSQLSERVERLICENSETERMS")]
        public void SetupParameterIsWrittenAsOneArgument(string item, string expected)
        {
            Assert.Equal(expected, SQLPara.GetParameter(item).ToString());
        }

        [Fact]
        public void GetParameterGivesTheTypesInstallCastsToAndNullForUnknownNames()
        {
            Assert.Null(SQLPara.GetParameter("/NOSUCHPARAMETER=1"));
            SQLPara_Feature features = (SQLPara_Feature)SQLPara.GetParameter("/FEATURES=RS,BIDS");
            // Feature values keep the order in which they were given.
            Assert.Equal(new List<SQLFeature> { SQLFeature.RS, SQLFeature.BIDS }, features.Values);
            Assert.IsType<SQLPara_GeneralNoValue>(SQLPara.GetParameter("/PRINTARGSONLY"));
        }

        [Fact]
        public void PassedParametersReplaceDefaultsInTheirPlaceAndOthersAreDropped()
        {
            List<SQLPara> defaults = new List<SQLPara>
            {
                new SQLPara_Action(SQLPara_Action.ValueDef.Install),
                new SQLPara_TcpEnabled(),
                new SQLPara_InstanceName("VALRARIA"),
                new SQLPara_GeneralNoValue(SQLParaDef.QuietSimple, SQLParaCategory.Control)
            };
            List<SQLPara> passed = new List<SQLPara>
            {
                SQLPara.GetParameter("/SAPWD=Secret#1"),
                SQLPara.GetParameter("/TCPENABLED=0"),
                SQLPara.GetParameter("/INSTANCENAME=OTHER")
            };
            // Defaults keep their order, and only their values change. /SAPWD has no default, so
            // it is dropped; untouched defaults such as /ACTION and /QuietSimple remain.
            Assert.Equal("/ACTION=Install /TCPENABLED=0 /INSTANCENAME=OTHER /QuietSimple",
                SQLExprHelper.GetSetupArgs(SQLExprHelper.GetFinalSetupParameters(defaults, passed)));
        }

        [Fact]
        public void CopyFileReturnsItsErrorCodes()
        {
            string dir = JobTests.Dir;
            // Reading JobTests.Dir has already run JobTests' static constructor, which created the
            // folder, so this call only guarantees it.
            Directory.CreateDirectory(dir);
            string src = Path.Combine(dir, "codes.src");
            File.WriteAllText(src, "new");
            Assert.Equal(-6, FileHelper.CopyFile(src + ".missing", Path.Combine(dir, "codes.dst"), true));
            Assert.Equal(-4, FileHelper.CopyFile(src, Path.Combine(dir, "no", "such", "dir.dst"), true));
            // Empty paths give -3, distinct from a missing source (-6) or a missing target folder
            // (-4).
            Assert.Equal(-3, FileHelper.CopyFile("", "", true));

            string readOnly = Path.Combine(dir, "codes.ro");
            File.WriteAllText(readOnly, "old");
            File.SetAttributes(readOnly, FileAttributes.ReadOnly);
            // A read-only target is still replaced when overwriting is requested.
            Assert.Equal(0, FileHelper.CopyFile(src, readOnly, true));
            Assert.Equal("new", File.ReadAllText(readOnly));
        }
    }
}
