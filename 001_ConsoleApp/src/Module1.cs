/*
 * Runs an interactive console client for an IM server through one shared ServerClientVB instance.
 * Main reads the server address, authentication mode and account, then calls Initialize and
 * OpenSession, and ends the process if either throws. It then loops over a numeric menu that
 * dispatches to the Show methods until "5" is entered, and finally calls CloseSession. Each Show
 * method hands ref structs or arrays plus a ResultCode to the client. On an exception it prints it
 * and asks GetEventDescription to turn the ResultCode into text. The list methods first call a
 * count method and size their arrays from that count before calling the matching Enum method.
 */
using System;
using CSCLIENTLib;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ConsoleApp
{
    internal static class Module1
    {
        /// <summary>
        /// Static and shared by every method, so the session opened in Main is the one all Show
        /// methods query; the menu loop is reached only after OpenSession returned without
        /// throwing.
        /// </summary>
        private static ServerClientVB Client = new ServerClientVB();

        //Извлекаем основные настройки аккаунта
        public static void ShowAccountInfo(string account)
        {
            // Only the Account field is set before ViewAccount; the struct goes by ref and the
            // printed fields are whatever the call writes back into it.
            VBAccountStruct Account = new VBAccountStruct();
            string DescriptionStr = null;
            // Starts at 0 and changes only if the client writes it, so the catch block describes
            // the last code written before the throw, or 0 if none was.
            uint ResultCode = 0;
            Console.WriteLine();
            Console.WriteLine("*** GETTING CURRENT ACCOUNT DETAILS ***");
            Console.WriteLine();
            Account.Account = account; //Устанавливаем активный аккаунт
            try
            {
                //Просим сервер выдать параметры активного аккаунта
                Client.ViewAccount(ref Account, ref ResultCode);
                //Выводим полученную информацию в консоль
                Console.WriteLine("Account: {0}", Account.Account);
                Console.WriteLine("First name: {0}", Account.FirstName);
                Console.WriteLine("Last name: {0}", Account.LastName);
                Console.WriteLine("Description: {0}", Account.Description);
                Console.WriteLine("Title: {0}", Account.Title);
                Console.WriteLine("Department: {0}", Account.Department);
                Console.WriteLine("Phone: {0}", Account.Phone);
                Console.WriteLine("E-mail: {0}", Account.Email);
                Console.WriteLine("Webpage: {0}", Account.WWW);
                Console.WriteLine("Notes: {0}", Account.Notes);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
            }
        }

        //Получаем список контактов
        public static void ShowContacts()
        {
            Console.WriteLine();
            Console.WriteLine("*** RECEIVING A LIST OF AVAILABLE USERS ***");
            Console.WriteLine();
            string DescriptionStr = null;
            VBOuStruct[] OUsStruct = null;
            VBContactStruct[] ContactsStruct = null;
            VBContactListStruct ContactList = new VBContactListStruct();
            uint ResultCode = 0;
            try
            {
                //Выгружаем список контактов, доступных текущему аккаунту
                Client.GetAvailableContacts(ref ContactList, ref ResultCode);
                // Both counts come from GetAvailableContacts and later decide array sizes and
                // whether each print section runs at all.
                Console.WriteLine("Available contacts received, Organizational Units: {0}, Contacts: {1}", ContactList.OUsCount, ContactList.ContactsCount);
                Console.WriteLine();
                Console.WriteLine("CONTACT LIST FLAGS:");
                Console.WriteLine();
                //Изучаем поле ContactListFlags структуры ContactList типа VBContactListStruct.
                if ((ContactList.ContactListFlags & 1) == 1) Console.WriteLine("Structured");
                // Each bit is tested on its own, so both lines can print; for example flags 3
                // prints "Structured" and "CollapsedOU", and flags 0 prints neither.
                if ((ContactList.ContactListFlags & 2) == 2) Console.WriteLine("CollapsedOU");
                //Определяем массивы, содержащие перечень доступных контактов и элементов OU
                if (ContactList.OUsCount > 0) OUsStruct = new VBOuStruct[ContactList.OUsCount + 1];
                // Each array gets one slot more than its count, and the print loops read only
                // indices 0 to count-1. For example, 4 contacts give an array of 5 with slot 4
                // unused. A count of 0 leaves that array null.
                if (ContactList.ContactsCount > 0) ContactsStruct = new VBContactStruct[ContactList.ContactsCount + 1];
                //Заполняем массивы. В случае успеха один или оба массива возвращают соответствующие данные
                //о контактах и/или OU
                Array OUs = OUsStruct;
                // The typed arrays are passed as Array because EnumAvailableContacts takes ref
                // Array; the call may hand back different arrays, so the results are cast back to
                // the typed variables afterwards.
                Array Contacts = ContactsStruct;
                Client.EnumAvailableContacts(ref OUs, ref Contacts, ref ResultCode);
                ContactsStruct = (VBContactStruct[])Contacts;
                OUsStruct = (VBOuStruct[])OUs;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
            }
            Console.WriteLine();
            // Printing runs after the try/catch and uses the counts from GetAvailableContacts
            // together with the arrays returned by EnumAvailableContacts.
            if (ContactList.OUsCount > 0)
            {
                Console.WriteLine("ORGANIZATIONAL UNITS:");
                Console.WriteLine();
                for (int i = 0; i <= ContactList.OUsCount - 1; i++)
                {
                    Console.WriteLine("{0}. ", i + 1);
                    Console.WriteLine("OU: {0}", OUsStruct[i].OUName);
                    Console.WriteLine("Description: {0}", OUsStruct[i].Description);
                    Console.WriteLine("ID: {0}", OUsStruct[i].Id);
                    Console.WriteLine("Parent ID: {0}", OUsStruct[i].ParentId);
                    Console.WriteLine();
                }
            }
            if (ContactList.ContactsCount > 0)
            {
                Console.WriteLine("CONTACTS:");
                Console.WriteLine();
                for (int i = 0; i <= ContactList.ContactsCount - 1; i++)
                {
                    Console.WriteLine("{0}. ", i + 1);
                    Console.WriteLine("Account: {0}", ContactsStruct[i].Account);
                    Console.WriteLine("First name: {0}", ContactsStruct[i].FirstName);
                    Console.WriteLine("Last name: {0}", ContactsStruct[i].LastName);
                    // Status 0 prints Online and 2 prints Away; every other value, 1 included,
                    // prints Offline.
                    if (ContactsStruct[i].Status == 0)
                    {
                        Console.WriteLine("Status: Online");
                    }
                    else if (ContactsStruct[i].Status == 2)
                    {
                        Console.WriteLine("Status: Away");
                    }
                    else
                    {
                        Console.WriteLine("Status: Offline");
                    }
                    Console.WriteLine("OU ID: {0}", ContactsStruct[i].OUId);
                    Console.WriteLine();
                }
            }
        }

        //Функция извлекает всю доступную информацию о назначенных учетной
        //записи группах
        public static void ShowGroups()
        {
            Console.WriteLine();
            Console.WriteLine("*** RECEIVING A LIST OF ASSIGNED GROUPS ***");
            Console.WriteLine();
            string DescriptionStr = null;
            uint ResultCode = 0;
            // GroupsCount is a ushort, but GroupsCount + 1 is computed as int, so the largest
            // count, 65535, gives an array of 65536 rather than wrapping to 0.
            ushort GroupsCount = 0;
            VBGroupStruct[] GroupsStruct = null;
            try
            {
                //Получаем количество назначенных учетной записи групп
                Client.GetGroups(ref GroupsCount, ref ResultCode);
                Console.WriteLine("Groups received: " + GroupsCount);
                Console.WriteLine();
                if (GroupsCount > 0)
                {
                    //Определяем размер массива GroupsStruct в виде GroupsCount + 1
                    GroupsStruct = new VBGroupStruct[GroupsCount + 1];
                    //Получаем всю доступную информацию о группе
                    Array Groups = GroupsStruct;
                    // EnumGroups fills the array sized from GetGroups, going through an Array
                    // variable for the ref parameter and cast back to VBGroupStruct[] afterwards.
                    Client.EnumGroups(ref Groups, ref ResultCode);
                    GroupsStruct = (VBGroupStruct[])Groups;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
            }
            if (GroupsCount > 0)
            {
                //Изучаем каждый элемент массива, возвращённый методом EnumGroups
                for (int i = 0; i <= GroupsCount - 1; i++)
                {
                    Console.WriteLine("{0}.", i + 1);
                    Console.WriteLine("Group: {0}", GroupsStruct[i].Group);
                    Console.WriteLine("Description: {0}", GroupsStruct[i].Description);
                    //Если Permissions больше нуля - учетная запись может отправлять сообщения
                    //членам этой группы
                    if (GroupsStruct[i].Permissions > 0)
                    {
                        Console.WriteLine("Permission: Send and receive");
                    }
                    else
                    {
                        Console.WriteLine("Permission: Receive only");
                    }
                    // Only bit 16 of GroupFlags decides this line; for example flags 17 has that
                    // bit set and prints "Not shown", while flags 15 prints "Shown".
                    if ((GroupsStruct[i].GroupFlags & 16) == 16)
                    {
                        Console.WriteLine("Assigned users: Not shown");
                    }
                    else
                    {
                        Console.WriteLine("Assigned users: Shown");
                    }
                    Console.WriteLine();
                }
            }
        }

        public static void ShowServerVersion()
        {
            Console.WriteLine();
            Console.WriteLine("*** RECEIVING A VERSION OF THE IM SERVER ***");
            Console.WriteLine();
            string DescriptionStr = null, VersionStr = null;
            uint ResultCode = 0;
            try
            {
                // The version text comes back through the ref string; if the call throws,
                // VersionStr is not printed and the error path runs instead.
                Client.GetServerVersion(ref VersionStr, ref ResultCode);
                Console.WriteLine("Version: {0}", VersionStr);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
            }
        }

        public static void ShowSessionId()
        {
            Console.WriteLine();
            Console.WriteLine("*** RECEIVING CURRENT IM SESSION ID ***");
            Console.WriteLine();
            string DescriptionStr = null, SessionKey = null;
            uint ResultCode = 0;
            try
            {
                // The session key comes back through the ref string and is printed as the session
                // ID.
                Client.GetSessionKey(ref SessionKey, ref ResultCode);
                Console.WriteLine("Session ID: {0}", SessionKey);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
            }
        }

        /// <summary>
        /// Marks the main thread as a single-threaded COM apartment, the thread on which Main calls
        /// into the client.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            uint ResultCode = 0;
            string DescriptionStr = null;
            string account;
            string password;
            string IpAddress;
            string MenuOption;
            Console.WriteLine("This sample console application is written on Microsoft Visual Basic 2012 and demonstrates how to use Briteno IM Client SDK version 1.0.");
            Console.WriteLine("Copyright(C) 2012-2023 Northwind Software. All right reserved.");
            Console.WriteLine();
            Console.WriteLine("*** CONNECTING TO IM SERVER ***");
            Console.WriteLine();
            Console.WriteLine();
            Console.WriteLine("> Enter IP address or computer name of Briteno Communication Server:");
            IpAddress = Console.ReadLine();
            Console.WriteLine();
            Console.WriteLine("> Enter a numeric value to indicate Authentication Mode to use for connection with the IM server:");
            Console.WriteLine("0 - Simple");
            Console.WriteLine("1 - Windows Authentication");
            Console.WriteLine("2 - Login/password");
            string ClientAuthenticationType = Console.ReadLine();
            Console.WriteLine();
            Console.WriteLine("> Enter account name under which you want to connect to the IM server:");
            account = Console.ReadLine();
            // Mode 0, or any value other than 1 or 2, connects with this fixed password and is
            // never prompted for one.
            password = "1";
            // Conversion.Val reads the leading number of the text, so "2abc" counts as 2 here and
            // prompts for a password. The non-short-circuit | evaluates both comparisons.
            if (Conversion.Val(ClientAuthenticationType) == 1 | Conversion.Val(ClientAuthenticationType) == 2)
            {
                Console.WriteLine();
                Console.WriteLine("> Enter password for the account:");
                password = Console.ReadLine();
            }
            try
            {
                // WindowHandle goes by ref, so Initialize may overwrite it; the other numeric
                // arguments are passed as literals.
                uint WindowHandle = 1;
                // Initialize runs before OpenSession inside the same try, so a failure in either
                // one lands in the same catch, which reports the ResultCode of whichever call
                // wrote it last.
                Client.Initialize(IpAddress, 0, 3, ref WindowHandle, ref ResultCode);
                string ExtraParam1 = "1";
                string ExtraParam2 = "1";
                // ToByte runs inside the try block, so a mode outside 0..255, or no number, ends up
                // in the connection-failure path.
                Client.OpenSession(Conversions.ToByte(ClientAuthenticationType), account, password, "1", "1", ref ExtraParam1, ref ExtraParam2, "1", ref ResultCode);
                Console.WriteLine();
                Console.WriteLine("> Connected to the IM server!");
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                Client.GetEventDescription(ResultCode, ref DescriptionStr);
                Console.WriteLine("Error occured: {0}", DescriptionStr);
                Console.WriteLine();
                Console.WriteLine("Press Enter to exit");
                Console.ReadLine();
                // Exits with code 0 after a failed connection, so the menu loop never runs without
                // an open session.
                Environment.Exit(0);
            }
            do
            {
                Console.WriteLine();
                Console.WriteLine("> Enter a numeric value to perform specific operation to the IM server:");
                Console.WriteLine("0 - Display current user account information");
                Console.WriteLine("1 - Retrieve a list of available contacts");
                Console.WriteLine("2 - Retrieve a list of assigned messaging groups");
                Console.WriteLine("3 - Display IM server version");
                Console.WriteLine("4 - Display current IM session ID");
                Console.WriteLine("5 - Close IM session and disconnect from the server");
                MenuOption = Console.ReadLine();
                // Matching is exact string equality, so input such as " 1" or "1 " matches no
                // option and the menu is simply shown again.
                if (MenuOption == "0")
                {
                    // Passes the account name typed at login, so this option always shows the
                    // account the session was opened with.
                    ShowAccountInfo(account);
                }
                else if (MenuOption == "1")
                {
                    ShowContacts();
                }
                else if (MenuOption == "2")
                {
                    ShowGroups();
                }
                else if (MenuOption == "3")
                {
                    ShowServerVersion();
                }
                else if (MenuOption == "4")
                {
                    ShowSessionId();
                }
            } while (MenuOption != "5");
            Console.WriteLine();
            Console.WriteLine("Disconnecting from the IM server and shutting down the client...");
            try
            {
                // CloseSession takes no ResultCode, so on failure only the exception is printed,
                // and the program still waits for Enter afterwards.
                Client.CloseSession();
                Console.WriteLine();
                Console.WriteLine("> Disconnected");
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
            }
            Console.WriteLine();
            Console.WriteLine("Press Enter to exit");
            Console.ReadLine();
        }
    }
}
