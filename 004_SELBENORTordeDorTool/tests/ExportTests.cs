/*
 * Tests the export tool three ways: whole program runs through ProgramRun, which fills the form
 * and records what it shows; direct calls on ClsTordeDorService; and value conversion in
 * ClsResultSet. Datafile.Make builds a SQLite file from the SQL script under stubs/omnis, so each
 * test gets its own datafile in its own temporary folder. The driver test deletes a registry key
 * and recreates it in a finally block, so later tests still find the driver.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.Win32;
using SELBENOR.TordeDorTool;
using Xunit;

namespace SELBENORTordeDorTool.Tests
{
    /// <summary>A datafile made from stubs/omnis/datafile.sql, read through the stand-in ODBC driver (stubs/omnis/setup-odbc.sh).</summary>
    static class Datafile
    {
        public static string Folder()
        {
            return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
        }

        public static string Make()
        {
            string file = Path.Combine(Folder(), "TordeDor.df1");
            // Five levels up from the test build folder reaches the folder holding stubs. The
            // shell feeds the script to sqlite3 on standard input.
            string sql = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "omnis", "datafile.sql");
            using (Process sqlite = Process.Start(new ProcessStartInfo("sh", "-c \"sqlite3 '" + file + "' < '" + sql + "'\"") { UseShellExecute = false }))
                sqlite.WaitForExit();
            return file;
        }
    }

    public class FormTests
    {
        [Fact]
        public void FormListsTheTopicsAndMarksTheMandatoryFields()
        {
            // With no arguments and no Export click, the three mandatory editors are already
            // marked, but username and password are not.
            Assert.Equal(new[] { "topics: Clients,Suppliers", "marked: lookUpEditAvailableExportTopics,buttonEditExportFile,buttonEditDatafileLocation" },
                         ProgramRun.Start(new string[0], false, new string[0]));
        }

        [Fact]
        public void ExportWithABlankMandatoryFieldIsRefused()
        {
            string output = Path.Combine(Datafile.Folder(), "out.xml");
            // The datafile is left blank, so Export is refused: the form stays open, only that
            // editor is marked, and no output file appears.
            Assert.Equal(new[] { "topics: Clients,Suppliers", "open", "marked: buttonEditDatafileLocation" },
                         ProgramRun.Start(new string[0], true, "lookUpEditAvailableExportTopics=2", "buttonEditExportFile=" + output));
            Assert.False(File.Exists(output));
        }

        [Fact]
        public void ExportWithALoneUsernameIsRefused()
        {
            string output = Path.Combine(Datafile.Folder(), "out.xml");
            // Four arguments give a username, and Main supplies an empty password. The password
            // editor is marked and the form stays open.
            Assert.Equal(new[] { "topics: Clients,Suppliers", "open", "marked: textEditPassword" },
                         ProgramRun.Start(new[] { "1", output, Datafile.Make(), "user" }, true, new string[0]));
            Assert.False(File.Exists(output));
        }

        [Fact]
        public void ExportWithoutTheDriverSaysItIsNotInstalled()
        {
            const string key = @"SOFTWARE\ODBC\ODBCINST.INI\Omnis ODBC Driver";
            // Without the driver's key, the export shows a message box, and its text is the second
            // recorded line.
            Registry.LocalMachine.DeleteSubKeyTree(key);
            try
            {
                Assert.Equal("OMNIS ODBC Driver not installed!", ProgramRun.Start(new[] { "1", Path.Combine(Datafile.Folder(), "out.xml"), Datafile.Make() }, true, new string[0])[1]);
            }
            finally
            {
                // The key is recreated even when the assertion fails.
                Registry.LocalMachine.CreateSubKey(key).Close();
            }
        }

        [Fact]
        public void ExportWritesTheChosenTopicAndKeepsTheFormOpen()
        {
            string output = Path.Combine(Datafile.Folder(), "out.xml");
            // An export started from the form leaves it open with nothing marked.
            Assert.Equal(new[] { "topics: Clients,Suppliers", "open", "marked: " },
                         ProgramRun.Start(new string[0], true, "lookUpEditAvailableExportTopics=2", "buttonEditExportFile=" + output, "buttonEditDatafileLocation=" + Datafile.Make()));
            XElement root = XElement.Load(output);
            Assert.Equal(new[] { "S001", "S002" }, root.Element("Suppliers").Elements("Supplier").Select(supplier => (string)supplier.Attribute("SupplierCode")));
            // The first supplier's child element values, in document order.
            Assert.Equal(new[] { "Meelfabriek Noord", "-1520.75", "2026-11-02", "1" }, root.Element("Suppliers").Element("Supplier").Elements().Select(element => element.Value));
        }

        [Fact]
        public void UnattendedExportWritesTheFileAndCloses()
        {
            string output = Path.Combine(Datafile.Folder(), "out.xml");
            // Five arguments run the unattended form, which writes the file and then closes.
            List<string> lines = ProgramRun.Start(new[] { "1", output, Datafile.Make(), "user", "secret" }, true, new string[0]);
            Assert.Equal(new[] { "topics: Clients,Suppliers", "closed", "marked: " }, lines);
            XElement client = XElement.Load(output).Element("Clients").Elements("Client").Last();
            Assert.Equal("C003", (string)client.Attribute("ClientCode"));
            Assert.Equal(new[] { "Name=Dupont SA", "City=", "CreditLimit=0.00", "Blocked=0", "Created=2024-06-30", "InvoiceCount=0", "Turnover=" },
                         client.Elements().Select(element => element.Name + "=" + element.Value));
        }
    }

    public class ServiceTests
    {
        [Fact]
        public void DefaultConfigurationIsWrittenWhenMissing()
        {
            string folder = Datafile.Folder();
            // With no ConfigTool.xml in the folder, this call writes the default configuration and
            // returns its ID and Name pairs.
            DataTable topics = ClsTordeDorService.AvailableTopics(folder);
            Assert.Equal(new object[] { 1, "Clients", 2, "Suppliers" }, topics.Rows.Cast<DataRow>().SelectMany(row => row.ItemArray));
            Assert.True(File.Exists(Path.Combine(folder, "ConfigTool.xml")));
        }

        [Fact]
        public void DsnFileNamesDriverCredentialsAndDatafile()
        {
            string file = Path.Combine(Datafile.Folder(), "OmnisConnection.dsn");
            Assert.True(ClsTordeDorService.IsOmnisConnectionCreated(file, "/data/TordeDor.df1", "user", "secret"));
            // The expected text is built with the platform's newline, so the DSN lines are
            // compared as written on this system.
            Assert.Equal("[ODBC]\r\nDRIVER=OMNIS ODBC Driver\r\nPassword=secret\r\nUsername=user\r\nDataFilePath=/data/TordeDor.df1".Replace("\r\n", Environment.NewLine), File.ReadAllText(file));
            // A file in a folder that does not exist gives false rather than an exception.
            Assert.False(ClsTordeDorService.IsOmnisConnectionCreated(Path.Combine(Datafile.Folder(), "missing", "x.dsn"), "d", "u", "p"));
        }

        [Fact]
        public void FailingQueryWritesNoFileAndAfterAGoodOneAnErrorElement()
        {
            string folder = Datafile.Folder();
            ClsTordeDorService.AvailableTopics(folder);
            // Adds configuration 3 to the default file written just above. Its query names a table
            // that the datafile lacks.
            File.WriteAllText(Path.Combine(folder, "ConfigTool.xml"), File.ReadAllText(Path.Combine(folder, "ConfigTool.xml"))
                .Replace("</Configurations>", "<Configuration ID=\"3\" Name=\"Broken\"><SqlStatement>SELECT Code FROM Nowhere</SqlStatement></Configuration></Configurations>"));
            string dsn = Path.Combine(folder, "OmnisConnection.dsn");
            ClsTordeDorService.IsOmnisConnectionCreated(dsn, Datafile.Make(), "", "");
            // A fresh service whose only query fails writes no file at all.
            new ClsTordeDorService(folder, dsn).CreateXmlFile(3, Path.Combine(folder, "broken.xml"));
            Assert.False(File.Exists(Path.Combine(folder, "broken.xml")));

            // The same instance runs a good query and then the failing one. The second file must
            // hold the two suppliers and an Error element carrying the database's message.
            ClsTordeDorService service = new ClsTordeDorService(folder, dsn);
            service.CreateXmlFile(2, Path.Combine(folder, "first.xml"));
            service.CreateXmlFile(3, Path.Combine(folder, "second.xml"));
            XElement second = XElement.Load(Path.Combine(folder, "second.xml"));
            Assert.Equal(2, second.Element("Suppliers").Elements().Count());
            Assert.Contains("Nowhere", second.Element("Error").Element("Message").Value);
        }
    }

    public class ResultSetTests
    {
        /// <summary>
        /// Each row gives a type name, a raw value and the expected text. Unparsable input yields
        /// an empty string, doubles get two decimals with either separator style, datetimes keep
        /// only the date, and booleans become 1 or 0. The "String" and "currency" rows come out
        /// through ToString.
        /// </summary>
        [Theory]
        [InlineData("integer", 42, "42")]
        [InlineData("integer", "17", "17")]
        [InlineData("integer", "x", "")]
        [InlineData("long", 9876543210L, "9876543210")]
        [InlineData("long", "9876543210", "9876543210")]
        [InlineData("long", "1.5", "")]
        [InlineData("boolean", true, "1")]
        [InlineData("bool", "YES", "1")]
        [InlineData("boolean", "True", "1")]
        [InlineData("boolean", "1", "1")]
        [InlineData("boolean", "no", "0")]
        [InlineData("double", 1234.5, "1234.50")]
        [InlineData("double", "1.234,5", "1234.50")]
        [InlineData("double", "1,234.5", "1234.50")]
        [InlineData("double", "abc", "")]
        [InlineData("datetime", "2026-12-15 10:30", "2026-12-15")]
        [InlineData("datetime", "not a date", "")]
        [InlineData("String", 7, "7")]
        [InlineData("currency", 3.5, "3.5")]
        public void ValuesAreConvertedByTheirType(string type, object value, string expected)
        {
            Assert.Equal(expected, new ClsResultSet("c", "C", type, false).ConvertToXmlValue(value));
        }

        [Fact]
        public void DateTimeValuesDropTheirTime()
        {
            Assert.Equal("2026-12-15", new ClsResultSet("c", "C", "datetime", false).ConvertToXmlValue(new DateTime(2026, 12, 15, 23, 59, 0)));
        }

        [Fact]
        public void ColumnsAreFoundByTheirExactName()
        {
            ClsResultSetCollection collection = new ClsResultSetCollection { new ClsResultSet("Code", "ClientCode", "string", true), new ClsResultSet("Name", "Name", "string", false) };
            Assert.Equal("Name", collection.FindByColumnName("Name").ColumnCaption);
            // The lookup is case-sensitive, so "code" does not find the column named "Code".
            Assert.Null(collection.FindByColumnName("code"));
        }
    }
}
