// Stand-in for the IM client library CSCLIENTLib, a COM library on Windows that cannot be had
// here. It keeps the members and structs that the three sample programs call, and talks over TCP
// to the IM server stand-in in stubs/ImServer (wire format in Line.cs).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace CSCLIENTLib
{
    // The fields of each struct travel in the order they are declared here.
    public struct VBAccountStruct { public string Account, FirstName, LastName, Description, Title, Department, Phone, Email, WWW, Notes; }
    public struct VBContactListStruct { public uint OUsCount, ContactsCount, ContactListFlags; }
    public struct VBOuStruct { public string OUName, Description; public uint Id, ParentId; }
    public struct VBContactStruct { public string Account, FirstName, LastName; public byte Status; public uint OUId; }
    public struct VBGroupStruct { public string Group, Description; public int Permissions; public uint GroupFlags; }
    public struct VBNotifyGroupStruct { public string Group, OldGroup, Description; public int Permissions; public uint GroupFlags; }
    public struct VBRecipientStruct { public byte Type; public string RecipientName; }
    public struct VBMessageStruct { public uint MessageFlags; public byte Type; public string SenderName, RecipientName, TypeName, MessageText, TextFont; public int TextSize, TextStyle, TextColor; }
    public struct VBMultipleMessageStruct { public uint MessageFlags; public string SenderName, MessageText, TextFont; public int TextSize, TextStyle, TextColor; }
    public struct VBMessageTypingStruct { public string RecipientName; }

    public interface IServerClientVB
    {
        void Initialize(string host, uint port, uint flags, ref uint hwnd, ref uint result);
        void OpenSession(byte authType, string login, string password, string p4, string p5, ref string p6, ref string p7, string p8, ref uint result);
        void CloseSession();
        void GetEventDescription(uint code, ref string description);
        void ViewAccount(ref VBAccountStruct account, ref uint result);
        void GetAvailableContacts(ref VBContactListStruct list, ref uint result);
        void EnumAvailableContacts(ref Array ous, ref Array contacts, ref uint result);
        void GetGroups(ref ushort count, ref uint result);
        void EnumGroups(ref Array groups, ref uint result);
        void GetServerVersion(ref string version, ref uint result);
        void GetSessionKey(ref string key, ref uint result);
        void GetAccountInformation(ref uint flags, ref string description, ref string id, ref uint result);
        void SendMessage(ref VBMessageStruct message, ref uint result);
        void SendMultipleMessage(ref VBMultipleMessageStruct message, ref Array recipients, ref uint result);
    }

    public class ServerClientVB : IServerClientVB
    {
        /// <summary>The window message that carries each notification to the window given to Initialize.</summary>
        public const int WM_PJIM = 0x465;
        public const uint CannotConnect = 0xE0, ConnectionLost = 0xE2;

        /// <summary>The text of every event code that this library or the server sets.</summary>
        static readonly Dictionary<uint, string> Events = new Dictionary<uint, string>
        {
            { 0, "The operation completed successfully." },
            { 0xA0, "The message has been delivered." },
            { 0xA1, "The message has been stored on the IM server for offline delivery." },
            { CannotConnect, "Cannot connect to the IM server: the host is unknown or does not answer." },
            { 0xE1, "No session is open with the IM server." },
            { ConnectionLost, "The connection to the IM server is lost." },
            { 0xE3, "The account is unknown to the IM server." },
            { 0xE4, "The password is wrong." },
            { 0xE5, "The authentication mode is unknown." },
            { 0xE6, "The recipient is unknown to the IM server." },
            { 0xE7, "The group is unknown to the IM server." },
            { 0xE8, "The account may not send messages to this group." },
            { 0xE9, "The IM server refused the request." },
        };

        /// <summary>The struct that each notification code carries in LParam; the others carry none.</summary>
        static readonly Dictionary<uint, Type> Notifications = new Dictionary<uint, Type>
        {
            { 250, typeof(VBMessageStruct) }, { 300, typeof(VBContactStruct) }, { 320, typeof(VBNotifyGroupStruct) },
            { 321, typeof(VBNotifyGroupStruct) }, { 322, typeof(VBNotifyGroupStruct) }, { 500, typeof(VBMessageTypingStruct) },
        };

        static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);

        TcpClient connection;
        StreamWriter writer;
        BlockingCollection<string[]> replies;
        VBOuStruct[] ous;
        VBContactStruct[] contacts;
        VBGroupStruct[] groups;

        public void Initialize(string host, uint port, uint flags, ref uint hwnd, ref uint result)
        {
            Drop();
            try
            {
                connection = new TcpClient(host, port == 0 ? Line.DefaultPort : (int)port);
            }
            catch (SocketException)
            {
                throw Fail(CannotConnect, ref result);
            }
            Control window = Control.FromHandle(new IntPtr(hwnd));
            NetworkStream stream = connection.GetStream();
            writer = new StreamWriter(stream, new UTF8Encoding(false)) { AutoFlush = true };
            BlockingCollection<string[]> queue = replies = new BlockingCollection<string[]>();
            new Thread(() => Read(new StreamReader(stream, Encoding.UTF8), queue, window)) { IsBackground = true }.Start();
            result = 0;
        }

        public void OpenSession(byte authType, string login, string password, string p4, string p5, ref string p6, ref string p7, string p8, ref uint result)
        {
            Call(ref result, "open", authType, login, password);
        }

        public void CloseSession()
        {
            uint result = 0;
            try
            {
                if (writer != null) Call(ref result, "close");
            }
            catch (COMException)
            {
                // The server may have ended the session already; closing it is still done.
            }
            Drop();
        }

        public void GetEventDescription(uint code, ref string description)
        {
            if (!Events.TryGetValue(code, out description)) description = string.Format("Unknown event code {0}.", code);
        }

        public void ViewAccount(ref VBAccountStruct account, ref uint result)
        {
            int next = 2;
            account = (VBAccountStruct)ReadStruct(typeof(VBAccountStruct), Call(ref result, "account", account.Account), ref next);
        }

        public void GetAvailableContacts(ref VBContactListStruct list, ref uint result)
        {
            string[] reply = Call(ref result, "contacts");
            int next = 2;
            list = (VBContactListStruct)ReadStruct(typeof(VBContactListStruct), reply, ref next);
            ous = ReadStructs<VBOuStruct>(reply, ref next, list.OUsCount);
            contacts = ReadStructs<VBContactStruct>(reply, ref next, list.ContactsCount);
        }

        public void EnumAvailableContacts(ref Array ous, ref Array contacts, ref uint result)
        {
            Fill(this.ous, ous);
            Fill(this.contacts, contacts);
            result = 0;
        }

        public void GetGroups(ref ushort count, ref uint result)
        {
            string[] reply = Call(ref result, "groups");
            int next = 3;
            count = ushort.Parse(reply[2]);
            groups = ReadStructs<VBGroupStruct>(reply, ref next, count);
        }

        public void EnumGroups(ref Array groups, ref uint result)
        {
            Fill(this.groups, groups);
            result = 0;
        }

        public void GetServerVersion(ref string version, ref uint result)
        {
            version = Call(ref result, "version")[2];
        }

        public void GetSessionKey(ref string key, ref uint result)
        {
            key = Call(ref result, "key")[2];
        }

        public void GetAccountInformation(ref uint flags, ref string description, ref string id, ref uint result)
        {
            string[] reply = Call(ref result, "info");
            flags = uint.Parse(reply[2]);
            description = reply[3];
            id = reply[4];
        }

        public void SendMessage(ref VBMessageStruct message, ref uint result)
        {
            Call(ref result, "send", Fields(message));
        }

        public void SendMultipleMessage(ref VBMultipleMessageStruct message, ref Array recipients, ref uint result)
        {
            List<object> request = Fields(message).ToList();
            foreach (VBRecipientStruct recipient in recipients) request.AddRange(new object[] { recipient.Type, recipient.RecipientName });
            Call(ref result, "sendmany", request.ToArray());
        }

        /// <summary>
        /// Sends one request and waits for its reply. The reply's second field is the event code: 0
        /// or a message status (&amp;HA0, &amp;HA1) returns the reply, any other code throws.
        /// </summary>
        string[] Call(ref uint result, string request, params object[] fields)
        {
            if (writer == null) throw Fail(0xE1, ref result);
            string[] reply;
            try
            {
                writer.WriteLine(Line.Join(new object[] { request }.Concat(fields)));
            }
            catch (IOException)
            {
                throw Fail(ConnectionLost, ref result);
            }
            if (!replies.TryTake(out reply, 10000)) throw Fail(ConnectionLost, ref result);
            result = uint.Parse(reply[1]);
            if (result != 0 && result != 0xA0 && result != 0xA1) throw Fail(result, ref result);
            return reply;
        }

        Exception Fail(uint code, ref uint result)
        {
            string description = null;
            result = code;
            GetEventDescription(code, ref description);
            return new COMException(description, (int)code);
        }

        void Drop()
        {
            if (connection != null) connection.Close();
            connection = null;
            writer = null;
        }

        /// <summary>
        /// The background reader: replies go to the waiting call, pushes from the server to the
        /// window given to Initialize, on that window's thread.
        /// </summary>
        static void Read(StreamReader reader, BlockingCollection<string[]> replies, Control window)
        {
            try
            {
                for (string line; (line = reader.ReadLine()) != null;)
                {
                    string[] fields = Line.Split(line);
                    if (fields[0] == "R") replies.Add(fields);
                    else if (window != null) Deliver(window, uint.Parse(fields[1]), fields);
                }
            }
            catch (IOException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
            replies.CompleteAdding();
        }

        static void Deliver(Control window, uint code, string[] fields)
        {
            Type type;
            IntPtr data = IntPtr.Zero;
            if (Notifications.TryGetValue(code, out type))
            {
                int next = 2;
                data = Marshal.AllocHGlobal(Marshal.SizeOf(type));
                Marshal.StructureToPtr(ReadStruct(type, fields, ref next), data, false);
            }
            MethodInvoker post = delegate
            {
                try
                {
                    WndProc.Invoke(window, new object[] { Message.Create(window.Handle, WM_PJIM, new IntPtr(code), data) });
                }
                finally
                {
                    if (type != null)
                    {
                        Marshal.DestroyStructure(data, type);
                        Marshal.FreeHGlobal(data);
                    }
                }
            };
            try
            {
                window.BeginInvoke(post);
            }
            catch (InvalidOperationException)
            {
                // The window is gone: nobody is left to tell.
            }
        }

        static object ReadStruct(Type type, string[] fields, ref int next)
        {
            object value = Activator.CreateInstance(type);
            foreach (FieldInfo field in type.GetFields())
                field.SetValue(value, Convert.ChangeType(fields[next++], field.FieldType, CultureInfo.InvariantCulture));
            return value;
        }

        static T[] ReadStructs<T>(string[] fields, ref int next, uint count)
        {
            T[] values = new T[count];
            for (int i = 0; i < count; i++) values[i] = (T)ReadStruct(typeof(T), fields, ref next);
            return values;
        }

        static object[] Fields(object value)
        {
            return value.GetType().GetFields().Select(field => field.GetValue(value)).ToArray();
        }

        /// <summary>Copies what the last Get call received into the caller's array, which may be null or longer.</summary>
        static void Fill(Array from, Array to)
        {
            if (from != null && to != null) Array.Copy(from, to, Math.Min(from.Length, to.Length));
        }
    }
}
