// Stand-in for the IM server, which cannot be had here. It serves the client library stand-in
// (stubs/CSCLIENTLib) over TCP, reads its directory from directory.txt beside it, and takes
// commands typed at its console (listed in the README) that change its data and notify the
// sessions concerned.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using CSCLIENTLib;

namespace ImServer
{
    class Account
    {
        public string Name, Password, FirstName, LastName, Description, Title, Department, Phone, Email, WWW, Notes, Id;
        public uint OUId, Flags, ContactListFlags;

        /// <summary>Fields as in directory.txt's account lines.</summary>
        public Account(string[] f)
        {
            Name = f[0]; Password = f[1]; FirstName = f[2]; LastName = f[3]; Description = f[4]; Title = f[5];
            Department = f[6]; Phone = f[7]; Email = f[8]; WWW = f[9]; Notes = f[10];
            OUId = uint.Parse(f[11]); Flags = uint.Parse(f[12]); ContactListFlags = uint.Parse(f[13]); Id = f[14];
        }
    }

    class Group
    {
        public string Name, Description;
        public uint Flags;
        /// <summary>Each member's permission: above 0 it may send to the group.</summary>
        public Dictionary<string, int> Members = new Dictionary<string, int>();

        /// <summary>Fields as in directory.txt's group lines.</summary>
        public Group(string[] f)
        {
            Name = f[0]; Description = f[1]; Flags = uint.Parse(f[2]);
            foreach (string member in f[3].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                Members[member.Split(':')[0]] = int.Parse(member.Split(':')[1]);
        }
    }

    /// <summary>One client's connection, and the session it has open, if any.</summary>
    class Connection
    {
        public readonly StreamWriter Out;
        public string Account, Key;
        public byte Status;

        public Connection(Stream stream)
        {
            Out = new StreamWriter(stream, new UTF8Encoding(false)) { AutoFlush = true };
        }

        public void Write(IEnumerable<object> fields)
        {
            lock (Out)
                try
                {
                    Out.WriteLine(Line.Join(fields));
                }
                catch (IOException)
                {
                    // The client is gone; its reader ends the session.
                }
        }

        public void Push(int code, params object[] fields)
        {
            Write(new object[] { "P", code }.Concat(fields));
        }
    }

    static class Program
    {
        const uint Delivered = 0xA0, Stored = 0xA1, NoSession = 0xE1, UnknownAccount = 0xE3, WrongPassword = 0xE4,
            UnknownMode = 0xE5, UnknownRecipient = 0xE6, UnknownGroup = 0xE7, NotPermitted = 0xE8, Refused = 0xE9;
        const int NewMessage = 250, ContactListChanged = 256, ContactListNeedsToBeRebuilt = 257, ContactListAdded = 258,
            ContactListRebuilt = 259, ContactStatus = 300, GroupAdded = 320, GroupChanged = 321, GroupRemoved = 322,
            SessionClosed = 340, SessionPingPing = 341, SessionClosedAsExisting = 342, AccountPasswordReset = 350, MessageTyping = 500;

        static readonly string DataFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.txt");
        /// <summary>Guards all the data below; every request and command holds it.</summary>
        static readonly object Lock = new object();
        static Dictionary<string, Account> Accounts;
        static Dictionary<string, Group> Groups;
        /// <summary>Each OU's fields in the order of VBOuStruct: name, description, id, parent id.</summary>
        static List<string[]> Ous;
        static readonly Dictionary<string, Connection> Sessions = new Dictionary<string, Connection>();
        static readonly Dictionary<string, List<object[]>> Offline = new Dictionary<string, List<object[]>>();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : Line.DefaultPort;
            Load();
            TcpListener listener = new TcpListener(IPAddress.Any, port);
            listener.Start();
            Console.WriteLine("IM server stand-in listening on port {0}", port);
            new Thread(() =>
            {
                while (true)
                {
                    TcpClient client = listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }) { IsBackground = true }.Start();
            for (string command; (command = Console.ReadLine()) != null;)
                lock (Lock)
                    try
                    {
                        Console.WriteLine(Execute(command.Trim()));
                    }
                    catch (Exception ex) when (ex is IndexOutOfRangeException || ex is FormatException)
                    {
                        Console.WriteLine("Incomplete command: {0}", command);
                    }
            // No console to read (started in the background): go on serving.
            Thread.Sleep(Timeout.Infinite);
        }

        static void Load()
        {
            Accounts = new Dictionary<string, Account>();
            Groups = new Dictionary<string, Group>();
            Ous = new List<string[]>();
            foreach (string line in File.ReadAllLines(DataFile).Where(line => line.Length > 0 && line[0] != '#'))
            {
                string[] fields = line.Split('|');
                string[] rest = fields.Skip(1).ToArray();
                if (fields[0] == "ou") Ous.Add(rest);
                else if (fields[0] == "account") Accounts[rest[0]] = new Account(rest);
                else if (fields[0] == "group") Groups[rest[0]] = new Group(rest);
            }
        }

        static void Serve(TcpClient client)
        {
            Connection connection = new Connection(client.GetStream());
            StreamReader reader = new StreamReader(client.GetStream(), Encoding.UTF8);
            try
            {
                for (string line; (line = reader.ReadLine()) != null;)
                    lock (Lock)
                        connection.Write(new object[] { "R" }.Concat(Request(connection, Line.Split(line))));
            }
            catch (IOException)
            {
            }
            lock (Lock) SignOut(connection);
            client.Close();
        }

        /// <summary>Answers one request: the event code, then the reply's fields.</summary>
        static object[] Request(Connection c, string[] f)
        {
            if (f[0] == "version") return new object[] { 0, "1.0 (IM server stand-in)" };
            if (f[0] == "open") return Open(c, byte.Parse(f[1]), f[2], f[3]);
            if (c.Account == null) return new object[] { NoSession };
            Account me = Accounts[c.Account];
            List<object> reply = new List<object> { 0 };
            switch (f[0])
            {
                case "close":
                    SignOut(c);
                    break;
                case "key":
                    reply.Add(c.Key);
                    break;
                case "info":
                    reply.AddRange(new object[] { me.Flags, me.Description, me.Id });
                    break;
                case "account":
                    Account a;
                    if (!Accounts.TryGetValue(f[1], out a)) return new object[] { UnknownAccount };
                    reply.AddRange(new object[] { a.Name, a.FirstName, a.LastName, a.Description, a.Title, a.Department, a.Phone, a.Email, a.WWW, a.Notes });
                    break;
                case "contacts":
                    List<Account> contacts = Accounts.Values.Where(other => other.Name != me.Name).ToList();
                    reply.AddRange(new object[] { Ous.Count, contacts.Count, me.ContactListFlags });
                    foreach (string[] ou in Ous) reply.AddRange(ou);
                    foreach (Account other in contacts) reply.AddRange(new object[] { other.Name, other.FirstName, other.LastName, StatusOf(other.Name), other.OUId });
                    break;
                case "groups":
                    List<Group> mine = Groups.Values.Where(g => g.Members.ContainsKey(me.Name)).ToList();
                    reply.Add(mine.Count);
                    foreach (Group g in mine) reply.AddRange(new object[] { g.Name, g.Description, g.Members[me.Name], g.Flags });
                    break;
                case "send":
                    // VBMessageStruct: MessageFlags, Type, SenderName, RecipientName, TypeName, then text and style.
                    return Send(c, f[1], new[] { f[2], f[2] == "1" ? f[5] : f[4] }, f.Skip(6));
                case "sendmany":
                    // VBMultipleMessageStruct: MessageFlags, SenderName, then text and style; then type and name of each recipient.
                    return Send(c, f[1], f.Skip(8).ToArray(), f.Skip(3).Take(5));
                default:
                    return new object[] { Refused };
            }
            return reply.ToArray();
        }

        static object[] Open(Connection c, byte mode, string login, string password)
        {
            Account account;
            if (mode > 2) return new object[] { UnknownMode };
            if (!Accounts.TryGetValue(login, out account)) return new object[] { UnknownAccount };
            if (mode != 0 && password != account.Password) return new object[] { WrongPassword };
            SignOut(c);
            Connection existing;
            if (Sessions.TryGetValue(login, out existing))
            {
                existing.Push(SessionClosedAsExisting);
                existing.Account = null;
            }
            c.Account = login;
            c.Key = Guid.NewGuid().ToString("B").ToUpperInvariant();
            c.Status = 0;
            Sessions[login] = c;
            TellStatus(account, 0);
            List<object[]> stored;
            if (Offline.TryGetValue(login, out stored))
                foreach (object[] message in stored) c.Push(NewMessage, message);
            Offline.Remove(login);
            return new object[] { 0, c.Key };
        }

        static void SignOut(Connection c)
        {
            if (c.Account == null) return;
            Sessions.Remove(c.Account);
            Account account;
            if (Accounts.TryGetValue(c.Account, out account)) TellStatus(account, 1);
            c.Account = null;
        }

        static byte StatusOf(string account)
        {
            Connection session;
            return Sessions.TryGetValue(account, out session) ? session.Status : (byte)1;
        }

        /// <summary>Tells every other session that the account's status is now 0 online, 1 offline or 2 away.</summary>
        static void TellStatus(Account a, byte status)
        {
            foreach (Connection session in Sessions.Values.Where(session => session.Account != a.Name))
                session.Push(ContactStatus, a.Name, a.FirstName, a.LastName, status, a.OUId);
        }

        /// <summary>
        /// Sends one message to recipients given as pairs of type (0 user, 1 group) and name. A
        /// group's message goes to each of its members but the sender. Returns the status: delivered
        /// when every recipient is online, stored when one of them gets it at its next sign-in.
        /// </summary>
        static object[] Send(Connection from, string flags, string[] recipients, IEnumerable<string> textAndStyle)
        {
            List<string[]> targets = new List<string[]>(); // account, type, group
            for (int i = 0; i < recipients.Length; i += 2)
            {
                string name = recipients[i + 1];
                Group group;
                int permission;
                if (recipients[i] != "1")
                {
                    if (!Accounts.ContainsKey(name)) return new object[] { UnknownRecipient };
                    targets.Add(new[] { name, "0", "" });
                }
                else if (!Groups.TryGetValue(name, out group)) return new object[] { UnknownGroup };
                else if (!group.Members.TryGetValue(from.Account, out permission) || permission <= 0) return new object[] { NotPermitted };
                else targets.AddRange(group.Members.Keys.Where(member => member != from.Account).Select(member => new[] { member, "1", name }));
            }
            uint status = Delivered;
            foreach (string[] target in targets)
            {
                // VBMessageStruct: MessageFlags, Type, SenderName, RecipientName, TypeName, then text and style.
                object[] message = new object[] { flags, target[1], from.Account, target[0], target[2] }.Concat(textAndStyle).ToArray();
                Connection session;
                if (Sessions.TryGetValue(target[0], out session))
                {
                    session.Push(NewMessage, message);
                    continue;
                }
                status = Stored;
                if (!Offline.ContainsKey(target[0])) Offline[target[0]] = new List<object[]>();
                Offline[target[0]].Add(message);
            }
            return new object[] { status };
        }

        /// <summary>Carries out one command typed at the console, and says what it did.</summary>
        static string Execute(string command)
        {
            string[] words = command.Split(new[] { ' ' }, 2);
            string rest = words.Length > 1 ? words[1] : "";
            string[] args = rest.Split(new[] { ' ' }, 2);
            Connection session;
            Group group;
            switch (words[0])
            {
                case "addgroup":
                    group = new Group(rest.Split('|'));
                    Groups[group.Name] = group;
                    TellMembers(GroupAdded, group, "");
                    return "Group added: " + group.Name;
                case "changegroup":
                    if (!Groups.Remove(args[0])) return "No such group: " + args[0];
                    group = new Group(args[1].Split('|'));
                    Groups[group.Name] = group;
                    TellMembers(GroupChanged, group, args[0]);
                    return "Group changed: " + args[0];
                case "removegroup":
                    if (!Groups.TryGetValue(rest, out group)) return "No such group: " + rest;
                    Groups.Remove(rest);
                    TellMembers(GroupRemoved, group, group.Name);
                    return "Group removed: " + rest;
                case "addaccount":
                case "changeaccount":
                    Account account = new Account(rest.Split('|'));
                    bool known = Accounts.ContainsKey(account.Name);
                    if (known != (words[0] == "changeaccount")) return known ? "Account exists: " + account.Name : "No such account: " + account.Name;
                    Accounts[account.Name] = account;
                    foreach (Connection other in Sessions.Values.Where(other => other.Account != account.Name))
                        other.Push(known ? ContactListChanged : ContactListAdded);
                    return (known ? "Account changed: " : "Account added: ") + account.Name;
                case "reload":
                    TellAll(ContactListNeedsToBeRebuilt);
                    Load();
                    TellAll(ContactListRebuilt);
                    return "Directory reloaded";
                case "resetpassword":
                    if (!Accounts.ContainsKey(args[0])) return "No such account: " + args[0];
                    Accounts[args[0]].Password = args[1];
                    if (Sessions.TryGetValue(args[0], out session)) session.Push(AccountPasswordReset);
                    return "Password reset: " + args[0];
                case "close":
                    if (!Sessions.TryGetValue(rest, out session)) return "No session: " + rest;
                    session.Push(SessionClosed);
                    SignOut(session);
                    return "Session closed: " + rest;
                case "away":
                    if (!Sessions.TryGetValue(rest, out session)) return "No session: " + rest;
                    session.Status = 2;
                    TellStatus(Accounts[rest], 2);
                    return "Away: " + rest;
                case "ping":
                    TellAll(SessionPingPing);
                    return "Pinged " + Sessions.Count + " session(s)";
                case "typing":
                    if (!Sessions.TryGetValue(args[1], out session)) return "No session: " + args[1];
                    session.Push(MessageTyping, args[0]);
                    return args[0] + " is typing to " + args[1];
                case "quit":
                    TellAll(SessionClosed);
                    Environment.Exit(0);
                    return "";
                default:
                    return "Unknown command: " + words[0];
            }
        }

        static void TellAll(int code)
        {
            foreach (Connection session in Sessions.Values) session.Push(code);
        }

        /// <summary>Tells each online member of the group about it (VBNotifyGroupStruct), with that member's permission.</summary>
        static void TellMembers(int code, Group group, string oldName)
        {
            foreach (KeyValuePair<string, int> member in group.Members)
            {
                Connection session;
                if (Sessions.TryGetValue(member.Key, out session))
                    session.Push(code, group.Name, oldName, group.Description, member.Value, group.Flags);
            }
        }
    }
}
