using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Obtaza.Windows.Forms.v2.MAPIMail
{
    /// <summary>
    /// A mail handed to the system's mail client through Simple MAPI (MAPISendMail), with its
    /// recipients (addresses, all "To") and attached files.
    /// </summary>
    public class MapiMailMessage
    {
        #region Members

        private string _subject;
        private string _body;
        private List<string> _recipients = new List<string>();
        private List<string> _files = new List<string>();

        #endregion

        #region Constructor

        public MapiMailMessage(string subject, string body)
        {
            _subject = subject;
            _body = body;
        }

        #endregion

        #region Properties

        public List<string> Recipients { get { return _recipients; } }
        public List<string> Files { get { return _files; } }

        #endregion

        #region Methods

        /// <summary>
        /// Hands the mail to the mail client, which shows it to the user to send.
        /// </summary>
        public void ShowDialog()
        {
            MapiMessage message = new MapiMessage();
            message.Subject = _subject;
            message.NoteText = _body;
            message.RecipientCount = _recipients.Count;
            message.Recipients = AllocArray(_recipients, delegate(string address)
            {
                MapiRecipDesc recipient = new MapiRecipDesc();
                recipient.RecipientClass = MAPI_TO;
                recipient.Name = address;
                recipient.Address = address;
                return recipient;
            });
            message.FileCount = _files.Count;
            message.Files = AllocArray(_files, delegate(string path)
            {
                MapiFileDesc file = new MapiFileDesc();
                file.Position = -1;
                file.PathName = path;
                file.FileName = System.IO.Path.GetFileName(path);
                return file;
            });
            try
            {
                int error = MAPISendMail(IntPtr.Zero, IntPtr.Zero, message, MAPI_LOGON_UI | MAPI_DIALOG, 0);
                // 1 is the user cancelling the mail; anything above is a failure.
                if (error > 1)
                    throw new InvalidOperationException(string.Format("The mail could not be handed to the mail client (MAPI error {0}).", error));
            }
            finally
            {
                FreeArray<MapiRecipDesc>(message.Recipients, _recipients.Count);
                FreeArray<MapiFileDesc>(message.Files, _files.Count);
            }
        }

        /// <summary>
        /// Copies one native struct per item into a block of unmanaged memory (zero for none).
        /// </summary>
        private static IntPtr AllocArray<T>(List<string> items, Converter<string, T> convert)
        {
            if (items.Count == 0)
                return IntPtr.Zero;

            int size = Marshal.SizeOf(typeof(T));
            IntPtr handle = Marshal.AllocHGlobal(items.Count * size);
            for (int i = 0; i < items.Count; i++)
                Marshal.StructureToPtr(convert(items[i]), (IntPtr)((long)handle + i * size), false);
            return handle;
        }

        private static void FreeArray<T>(IntPtr handle, int count)
        {
            if (handle == IntPtr.Zero)
                return;

            int size = Marshal.SizeOf(typeof(T));
            for (int i = 0; i < count; i++)
                Marshal.DestroyStructure((IntPtr)((long)handle + i * size), typeof(T));
            Marshal.FreeHGlobal(handle);
        }

        #endregion

        #region MAPI Interop

        private const int MAPI_LOGON_UI = 0x1;
        private const int MAPI_DIALOG = 0x8;
        private const int MAPI_TO = 1;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private class MapiMessage
        {
            public int Reserved = 0;
            public string Subject;
            public string NoteText;
            public string MessageType = null;
            public string DateReceived = null;
            public string ConversationID = null;
            public int Flags = 0;
            public IntPtr Originator = IntPtr.Zero;
            public int RecipientCount;
            public IntPtr Recipients = IntPtr.Zero;
            public int FileCount;
            public IntPtr Files = IntPtr.Zero;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private struct MapiRecipDesc
        {
            public int Reserved;
            public int RecipientClass;
            public string Name;
            public string Address;
            public int eIDSize;
            public IntPtr EntryID;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private struct MapiFileDesc
        {
            public int Reserved;
            public int Flags;
            public int Position;
            public string PathName;
            public string FileName;
            public IntPtr FileType;
        }

        [DllImport("MAPI32.DLL", CharSet = CharSet.Ansi)]
        private static extern int MAPISendMail(IntPtr session, IntPtr hwnd, MapiMessage message, int flags, int reserved);

        #endregion
    }
}
