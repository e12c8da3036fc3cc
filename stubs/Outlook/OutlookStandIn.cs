// STAND-IN for Microsoft Outlook's interop assembly (Microsoft.Office.Interop.Outlook), which is not
// on this machine. It holds only the members welleRio calls (MelleTo's frmMain and VelvidexUtilities,
// CalreTia's MinITTabControl, BeldeBex's frmVelvidexUserOutlookImport). Enum values are Outlook's own.
//
// Folder: the environment variable WELLERIO_OFFICE_OUT (default: <system temp>/office-out).
//
// Input (read each time a folder's Items are taken; a missing file means an empty folder).
// UTF-8 text, one item per line, fields separated by TAB; empty lines and lines starting with #
// are skipped; missing trailing fields are empty.
//   calendar.txt  Start <TAB> Subject <TAB> RequiredAttendees <TAB> OptionalAttendees <TAB> Recipients
//                 Start is "yyyy-MM-dd HH:mm" or "yyyy-MM-dd HH:mm:ss" (local time);
//                 Recipients holds the attendees' e-mail addresses separated by ";".
//   contacts.txt  FirstName <TAB> LastName <TAB> Title <TAB> CompanyName <TAB> Department <TAB>
//                 JobTitle <TAB> Email1Address <TAB> BusinessTelephoneNumber <TAB>
//                 BusinessFaxNumber <TAB> BusinessAddress <TAB> MobileTelephoneNumber
//                 (BusinessAddress may hold "\n" for a line break).
//
// Output (UTF-8, <n> = first free number in the folder):
//   mail-<n>.txt  written by MailItem.Display() and MailItem.Send():
//                   Action: Display|Send
//                   To: <To>
//                   Subject: <Subject>
//                   Attachment: <path>        (one line per attachment, in order added)
//                   <empty line>
//                   <Body>
//   task-<n>.txt  written by TaskItem.Save(), same layout with the lines
//                   Action: Save, Subject, Owner, StartDate, DueDate (yyyy-MM-dd, empty when unset),
//                   Assigned: True|False, empty line, Body.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlDefaultFolders { olFolderCalendar = 9, olFolderContacts = 10, olFolderTasks = 13 }
    public enum OlItemType { olMailItem = 0, olTaskItem = 3 }

    public class Application
    {
        /// <summary>Only the "MAPI" namespace exists, as in Outlook.</summary>
        public NameSpace GetNamespace(string Type)
        {
            if (!string.Equals(Type, "MAPI", StringComparison.OrdinalIgnoreCase))
                throw new COMException("The operation failed.");
            return new NameSpace();
        }

        public object CreateItem(OlItemType ItemType)
        {
            switch (ItemType)
            {
                case OlItemType.olMailItem: return new MailItem();
                case OlItemType.olTaskItem: return new TaskItem();
                default: throw new COMException("The operation failed.");
            }
        }
    }

    public class NameSpace
    {
        /// <summary>The top-level folders: the default calendar, contacts and tasks folders.</summary>
        public Folders Folders
        {
            get
            {
                return new Folders(new[] {
                    new MAPIFolder(OlDefaultFolders.olFolderCalendar),
                    new MAPIFolder(OlDefaultFolders.olFolderContacts),
                    new MAPIFolder(OlDefaultFolders.olFolderTasks) });
            }
        }

        public MAPIFolder GetDefaultFolder(OlDefaultFolders FolderType)
        {
            if (!Enum.IsDefined(typeof(OlDefaultFolders), FolderType)) throw new COMException("The operation failed.");
            return new MAPIFolder(FolderType);
        }
    }

    public class MAPIFolder
    {
        private readonly OlDefaultFolders _kind;
        internal MAPIFolder(OlDefaultFolders kind) { _kind = kind; }

        public string Name
        {
            get
            {
                switch (_kind)
                {
                    case OlDefaultFolders.olFolderCalendar: return "Calendar";
                    case OlDefaultFolders.olFolderContacts: return "Contacts";
                    default: return "Tasks";
                }
            }
        }

        /// <summary>The stand-in's folders have no sub-folders.</summary>
        public Folders Folders { get { return new Folders(new MAPIFolder[0]); } }

        public Items Items
        {
            get
            {
                var list = new List<object>();
                if (_kind == OlDefaultFolders.olFolderCalendar)
                    foreach (string[] f in OfficeOut.ReadItems("calendar.txt")) list.Add(AppointmentItem.FromFields(f));
                else if (_kind == OlDefaultFolders.olFolderContacts)
                    foreach (string[] f in OfficeOut.ReadItems("contacts.txt")) list.Add(ContactItem.FromFields(f));
                return new Items(list);
            }
        }
    }

    public class Folders : IEnumerable
    {
        private readonly MAPIFolder[] _folders;
        internal Folders(MAPIFolder[] folders) { _folders = folders; }

        public IEnumerator GetEnumerator() { return _folders.GetEnumerator(); }
    }

    public class Items : IEnumerable
    {
        private readonly List<object> _items;
        internal Items(List<object> items) { _items = items; }

        /// <summary>Kept for the callers; the stand-in's calendar holds single occurrences only.</summary>
        public bool IncludeRecurrences { get; set; }

        public int Count { get { return _items.Count; } }

        /// <summary>1-based, as in Outlook.</summary>
        public object Item(object Index)
        {
            int i = Convert.ToInt32(Index, CultureInfo.InvariantCulture);
            if (i < 1 || i > _items.Count) throw new COMException("Array index out of bounds.");
            return _items[i - 1];
        }

        public IEnumerator GetEnumerator() { return _items.GetEnumerator(); }
    }

    public class AppointmentItem
    {
        public DateTime Start { get; set; }
        public string Subject { get; set; }
        public string RequiredAttendees { get; set; }
        public string OptionalAttendees { get; set; }
        public Recipients Recipients { get; private set; }

        internal static AppointmentItem FromFields(string[] f)
        {
            var a = new AppointmentItem
            {
                Start = DateTime.ParseExact(f[0].Trim(), new[] { "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss" },
                                            CultureInfo.InvariantCulture, DateTimeStyles.None),
                Subject = f[1],
                RequiredAttendees = f[2],
                OptionalAttendees = f[3],
                Recipients = new Recipients()
            };
            foreach (string address in f[4].Split(';'))
                if (address.Trim().Length > 0) a.Recipients.Add(address.Trim());
            return a;
        }
    }

    public class Recipients : IEnumerable
    {
        private readonly List<Recipient> _list = new List<Recipient>();

        internal Recipient Add(string Name)
        {
            var r = new Recipient { Address = Name };
            _list.Add(r);
            return r;
        }

        public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
    }

    public class Recipient
    {
        public string Address { get; internal set; }
    }

    public class ContactItem
    {
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Title { get; set; }
        public string CompanyName { get; set; }
        public string Department { get; set; }
        public string JobTitle { get; set; }
        public string Email1Address { get; set; }
        public string BusinessTelephoneNumber { get; set; }
        public string BusinessFaxNumber { get; set; }
        public string BusinessAddress { get; set; }
        public string MobileTelephoneNumber { get; set; }

        internal static ContactItem FromFields(string[] f)
        {
            return new ContactItem
            {
                FirstName = f[0], LastName = f[1], Title = f[2], CompanyName = f[3], Department = f[4],
                JobTitle = f[5], Email1Address = f[6], BusinessTelephoneNumber = f[7], BusinessFaxNumber = f[8],
                BusinessAddress = f[9].Replace("\\n", "\r\n"), MobileTelephoneNumber = f[10]
            };
        }
    }

    public class MailItem
    {
        private string _file;

        public MailItem() { Attachments = new Attachments(); }

        public string To { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public Attachments Attachments { get; private set; }

        public void Display() { Write("Display"); }
        public void Send() { Write("Send"); }

        private void Write(string action)
        {
            if (_file == null) _file = OfficeOut.NewFile("mail");
            var sb = new StringBuilder();
            sb.Append("Action: ").Append(action).Append('\n');
            sb.Append("To: ").Append(To).Append('\n');
            sb.Append("Subject: ").Append(Subject).Append('\n');
            foreach (Attachment a in Attachments) sb.Append("Attachment: ").Append(a.PathName).Append('\n');
            sb.Append('\n').Append(Body);
            File.WriteAllText(_file, sb.ToString(), new UTF8Encoding(false));
        }
    }

    public class Attachments : IEnumerable
    {
        private readonly List<Attachment> _list = new List<Attachment>();

        /// <summary>The file must exist, as in Outlook.</summary>
        public Attachment Add(object Source)
        {
            string path = Convert.ToString(Source, CultureInfo.InvariantCulture);
            if (!File.Exists(path)) throw new COMException("Cannot find this file. Verify the path and file name are correct.");
            var a = new Attachment { PathName = path };
            _list.Add(a);
            return a;
        }

        public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
    }

    public class Attachment
    {
        public string PathName { get; internal set; }
    }

    public class TaskItem
    {
        private string _file;

        public string Subject { get; set; }
        public string Body { get; set; }
        public DateTime DueDate { get; set; }
        public DateTime StartDate { get; set; }
        public string Owner { get; set; }
        internal bool Assigned;

        public void Assign() { Assigned = true; }

        public void Save()
        {
            if (_file == null) _file = OfficeOut.NewFile("task");
            var sb = new StringBuilder();
            sb.Append("Action: Save\n");
            sb.Append("Subject: ").Append(Subject).Append('\n');
            sb.Append("Owner: ").Append(Owner).Append('\n');
            sb.Append("StartDate: ").Append(Day(StartDate)).Append('\n');
            sb.Append("DueDate: ").Append(Day(DueDate)).Append('\n');
            sb.Append("Assigned: ").Append(Assigned ? "True" : "False").Append('\n');
            sb.Append('\n').Append(Body);
            File.WriteAllText(_file, sb.ToString(), new UTF8Encoding(false));
        }

        private static string Day(DateTime d)
        {
            return d == DateTime.MinValue ? "" : d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
        }
    }
}

/// <summary>The Outlook stand-in's part of the shared folder (stubs/OfficeOut.cs): its input files.</summary>
internal static partial class OfficeOut
{
    /// <summary>The items of a store file, each as its fields (padded to 11).</summary>
    internal static IEnumerable<string[]> ReadItems(string name)
    {
        string path = Path.Combine(Folder, name);
        if (!File.Exists(path)) yield break;
        foreach (string line in File.ReadAllLines(path, Encoding.UTF8))
        {
            if (line.Trim().Length == 0 || line.StartsWith("#")) continue;
            string[] f = line.Split('\t');
            if (f.Length < 11) Array.Resize(ref f, 11);
            for (int i = 0; i < f.Length; i++) if (f[i] == null) f[i] = "";
            yield return f;
        }
    }
}
