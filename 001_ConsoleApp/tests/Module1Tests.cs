using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using CSCLIENTLib;
using Xunit;

namespace ConsoleApp.Tests
{
    /// <summary>The IM server stand-in, started for the test class on the port that the programs use, with its console at hand.</summary>
    public sealed class ImServerFixture : IDisposable
    {
        /// <summary>
        /// A field initializer runs before the constructor body, so the server is already started
        /// when the constructor reads its first line.
        /// </summary>
        readonly Process server = Start("ImServer.exe");

        public ImServerFixture()
        {
            // ReadLine blocks until the server prints a line; null means its output ended before
            // any line was printed.
            string first = server.StandardOutput.ReadLine();
            if (first == null || !first.Contains("listening")) throw new InvalidOperationException("The IM server stand-in did not start: " + first);
        }

        /// <summary>Types a command at the server's console and returns its answer.</summary>
        public string Command(string line)
        {
            // Exactly one line is read back per command, so this relies on each console command
            // answering with a single line.
            server.StandardInput.WriteLine(line);
            return server.StandardOutput.ReadLine();
        }

        public void Dispose()
        {
            // WaitForExit after Kill makes sure the process has ended before Dispose returns.
            server.Kill();
            server.WaitForExit();
        }

        /// <summary>Starts a program that lies beside the tests under mono, its console redirected.</summary>
        public static Process Start(string program)
        {
            // The path is quoted so that a base directory containing spaces stays one argument to
            // mono; redirecting the streams requires UseShellExecute to be false.
            return Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) + "\"")
            {
                UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true
            });
        }
    }

    /// <summary>ConsoleApp run as its user runs it, against the IM server stand-in. One class, so one server on the programs' port.</summary>
    public class Module1Tests : IClassFixture<ImServerFixture>
    {
        /// <summary>
        /// Expected multi-line blocks are joined with the platform newline, the same ending that
        /// console output lines get.
        /// </summary>
        static readonly string NL = Environment.NewLine;
        readonly ImServerFixture server;

        public Module1Tests(ImServerFixture server)
        {
            this.server = server;
        }

        /// <summary>Runs ConsoleApp with these lines typed at its prompts; returns what it printed.</summary>
        static string Run(params string[] lines)
        {
            using (Process app = ImServerFixture.Start("ConsoleApp.exe"))
            {
                // For example, Run("localhost", "2", "demo", "wrong", "") writes
                // "localhost\n2\ndemo\nwrong\n\n". Closing the input afterwards gives the program
                // end of input if it asks for more lines than were given, so it does not wait
                // forever.
                app.StandardInput.Write(string.Join("\n", lines) + "\n");
                app.StandardInput.Close();
                // Reading to the end before WaitForExit keeps the child from blocking on a full
                // output pipe while the test waits for it to exit.
                string output = app.StandardOutput.ReadToEnd();
                app.WaitForExit();
                return output;
            }
        }

        /// <summary>Signs in to localhost with login and password (mode 2), picks the options, then 5.</summary>
        static string Menu(string login, params string[] options)
        {
            // Menu("demo", "0") types localhost, 2, demo, demo, 0, 5 and an empty line, so the
            // password is always the same as the login.
            return Run(new[] { "localhost", "2", login, login }.Concat(options).Concat(new[] { "5", "" }).ToArray());
        }

        /// <summary>
        /// Opens a session in mode 2 on the default port (port 0), using the login as the password.
        /// The session stays open until the caller calls CloseSession.
        /// </summary>
        static ServerClientVB SignIn(string login)
        {
            ServerClientVB client = new ServerClientVB();
            uint hwnd = 1, result = 0;
            string p6 = "1", p7 = "1";
            client.Initialize("localhost", 0, 3, ref hwnd, ref result);
            client.OpenSession(2, login, login, "1", "1", ref p6, ref p7, "1", ref result);
            return client;
        }

        static string Lines(params string[] lines)
        {
            return string.Join(NL, lines);
        }

        [Fact]
        public void ConnectsRedrawsTheMenuOnOtherInputAndDisconnects()
        {
            // "x" is not a menu option, so the menu prompt is printed twice: once after connecting
            // and once more after "x", before 5 disconnects.
            string output = Menu("demo", "x");
            Assert.Contains("> Connected to the IM server!", output);
            Assert.Equal(2, Regex.Matches(output, "> Enter a numeric value to perform specific operation").Count);
            Assert.Contains(Lines("Disconnecting from the IM server and shutting down the client...", "", "> Disconnected"), output);
        }

        [Fact]
        public void ReportsWhatTheServerRefusesAndChecksNoPasswordInSimpleMode()
        {
            Assert.Contains("Error occured: The password is wrong.", Run("localhost", "2", "demo", "wrong", ""));
            Assert.Contains("Error occured: The account is unknown to the IM server.", Run("localhost", "1", "nobody", "nobody", ""));
            Assert.Contains("Error occured: The authentication mode is unknown.", Run("localhost", "3", "demo", ""));
            // The mode "x" is not a number, and only the "Error occured: " prefix is checked, not
            // the rest of the text.
            Assert.Contains("Error occured: ", Run("localhost", "x", "demo", ""));
            // Names under .invalid never resolve, so the connection fails before any session can
            // be opened.
            Assert.Contains("Error occured: Cannot connect to the IM server: the host is unknown or does not answer.", Run("imserver.invalid", "0", "demo", ""));
            // Mode 0 asks for no password, so the next input, "5", is taken as the menu choice.
            string simple = Run("localhost", "0", "demo", "5", "");
            Assert.DoesNotContain("> Enter password for the account:", simple);
            Assert.Contains("> Connected to the IM server!", simple);
        }

        [Fact]
        public void ShowsTheAccountDetails()
        {
            Assert.Contains(Lines("Account: demo", "First name: Demo", "Last name: User", "Description: Account for trying the sample programs",
                "Title: Sales manager", "Department: Sales", "Phone: +1 555 0100", "E-mail: demo@example.com",
                "Webpage: http://www.example.com/demo", "Notes: Signs in from every sample program"), Menu("demo", "0"));
        }

        [Fact]
        public void ShowsTheContactListFlagsUnitsAndContactsWithTheirStatus()
        {
            // alice and bob sign in before ConsoleApp runs, so they are listed as online; the away
            // command then sets bob's status to away.
            ServerClientVB alice = SignIn("alice"), bob = SignIn("bob");
            Assert.Equal("Away: bob", server.Command("away bob"));
            string output = Menu("demo", "1");
            // The sessions are closed before the assertions, so they end even when an assertion
            // fails.
            alice.CloseSession();
            bob.CloseSession();
            Assert.Contains(Lines("Available contacts received, Organizational Units: 2, Contacts: 2", "", "CONTACT LIST FLAGS:", "", "Structured", "CollapsedOU"), output);
            Assert.Contains(Lines("2. ", "OU: Support", "Description: Customer support, part of the head office", "ID: 2", "Parent ID: 1"), output);
            Assert.Contains(Lines("Account: alice", "First name: Alice", "Last name: Brown", "Status: Online", "OU ID: 2"), output);
            Assert.Contains(Lines("Account: bob", "First name: Bob", "Last name: Green", "Status: Away"), output);
            // This run happens after alice has signed out, so she is now listed as offline.
            Assert.Contains(Lines("Last name: Brown", "Status: Offline"), Menu("demo", "1"));
            Assert.DoesNotContain("Structured", Menu("alice", "1"));
        }

        [Fact]
        public void ShowsTheGroupsWithPermissionAndMemberList()
        {
            Assert.Contains(Lines("Groups received: 2", "", "1.", "Group: staff", "Description: Everyone in the company",
                "Permission: Send and receive", "Assigned users: Shown", "", "2.", "Group: news", "Description: Company announcements",
                "Permission: Receive only", "Assigned users: Not shown"), Menu("demo", "2"));
        }

        [Fact]
        public void ShowsGroupsAsTheServerChangesThem()
        {
            // Replaces news with a description of "Company news", flags 0, and permission 1 for
            // demo, so the group is shown as send and receive with its users shown.
            server.Command("changegroup news news|Company news|0|demo:1");
            Assert.Contains(Lines("Group: news", "Description: Company news", "Permission: Send and receive", "Assigned users: Shown"), Menu("demo", "2"));
            server.Command("removegroup news");
            Assert.Contains("Groups received: 1", Menu("demo", "2"));
            // reload reads the directory again, so later tests see the original two groups.
            server.Command("reload");
        }

        [Fact]
        public void ShowsTheServerVersion()
        {
            Assert.Contains("Version: 1.0 (IM server stand-in)", Menu("demo", "3"));
        }

        [Fact]
        public void ShowsTheSessionId()
        {
            // The key has the form of an upper-case GUID in braces: 36 hexadecimal digits and
            // dashes.
            Assert.Matches(@"Session ID: \{[0-9A-F-]{36}\}", Menu("demo", "4"));
        }
    }
}
