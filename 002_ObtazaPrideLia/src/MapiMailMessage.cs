/*
 * Builds a Simple MAPI message from a subject, body, recipients and attachment paths, and passes
 * it to MAPISendMail so that the system's mail client opens the mail for the user. ShowDialog
 * copies the fields into the interop MapiMessage. It takes the recipients' unmanaged block from
 * RecipientCollection and lays out one MapiFileDesc per file in memory from AllocHGlobal. The
 * attachment block is freed in a finally after the call, and the recipient representation is
 * disposed when its using ends, so both outlive MAPISendMail. The attachments are laid out afresh
 * on every call.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Obtaza.PrideLia
{
    /// <summary>
    /// A mail handed to the system's mail client through Simple MAPI (MAPISendMail), with its
    /// recipients and attached files. Recipient and RecipientCollection hold its recipients.
    /// </summary>
    public class MapiMailMessage
    {
        #region Enums

        /// <summary>
        /// The values match Simple MAPI's recipient classes: MAPI_TO is 1, MAPI_CC is 2 and
        /// MAPI_BCC is 3, with CC and BCC counting on from To.
        /// </summary>
        public enum RecipientType : int
        {
            To = 1,
            CC,
            BCC
        };

        #endregion

        #region Members

        private string _subject;
        private string _body;
        private RecipientCollection _recipients = new RecipientCollection();
        /// <summary>
        /// Each item must be a string path, because AllocAttachments casts it; any other type
        /// throws InvalidCastException when the mail is shown.
        /// </summary>
        private ArrayList _files = new ArrayList();

        #endregion

        #region Constructor

        public MapiMailMessage(string subject, string body)
        {
            _subject = subject;
            _body = body;
        }

        #endregion

        #region Properties

        public string Subject { get { return _subject; } set { _subject = value; } }
        public string Body { get { return _body; } set { _body = value; } }
        public RecipientCollection Recipients { get { return _recipients; } }
        public ArrayList Files { get { return _files; } }

        #endregion

        #region Methods

        /// <summary>
        /// Hands the mail to the mail client, which shows it to the user to send.
        /// </summary>
        public void ShowDialog()
        {
            MAPIHelperInterop.MapiMessage message = new MAPIHelperInterop.MapiMessage();
            message.Subject = _subject;
            message.NoteText = _body;

            using (RecipientCollection.InteropRecipientCollection recipients = _recipients.GetInteropRepresentation())
            {
                message.Recipients = recipients.Handle;
                message.RecipientCount = _recipients.Count;
                // FileCount is set through the out parameter, so the count and the pointer
                // describe the same block; with no files they are zero and a null pointer.
                message.Files = AllocAttachments(out message.FileCount);
                try
                {
                    // No session and no parent window. MAPI_LOGON_UI lets the client ask for a
                    // logon, and MAPI_DIALOG makes it show the message for editing. Simple MAPI
                    // returns 0 for success and 1 when the user cancels, so only codes above 1
                    // throw.
                    int error = MAPIHelperInterop.MAPISendMail(IntPtr.Zero, IntPtr.Zero, message, MAPIHelperInterop.MAPI_LOGON_UI | MAPIHelperInterop.MAPI_DIALOG, 0);
                    if (error > 1)
                        throw new InvalidOperationException(string.Format("The mail could not be handed to the mail client (MAPI error {0}).", error));
                }
                finally
                {
                    FreeAttachments(message.Files, message.FileCount);
                }
            }
        }

        private IntPtr AllocAttachments(out int fileCount)
        {
            fileCount = _files.Count;
            if (fileCount == 0)
                return IntPtr.Zero;

            int size = Marshal.SizeOf(typeof(MAPIHelperInterop.MapiFileDesc));
            // All entries sit in one block, with entry i at handle + i * size; for example, if
            // size is 24, the third file starts 48 bytes in.
            IntPtr handle = Marshal.AllocHGlobal(fileCount * size);
            for (int i = 0; i < fileCount; i++)
            {
                MAPIHelperInterop.MapiFileDesc file = new MAPIHelperInterop.MapiFileDesc();
                // -1 tells MAPI not to place the attachment at any position in the body text.
                file.Position = -1;
                file.PathName = (string)_files[i];
                file.FileName = System.IO.Path.GetFileName(file.PathName);
                // false, because the block is fresh and holds no old strings to free. This call
                // allocates unmanaged ANSI copies of PathName and FileName, which FreeAttachments
                // must release.
                Marshal.StructureToPtr(file, (IntPtr)((long)handle + i * size), false);
            }
            return handle;
        }

        private static void FreeAttachments(IntPtr handle, int fileCount)
        {
            if (handle == IntPtr.Zero)
                return;

            int size = Marshal.SizeOf(typeof(MAPIHelperInterop.MapiFileDesc));
            // DestroyStructure frees the string copies inside each entry, so it has to run before
            // FreeHGlobal releases the block that holds them.
            for (int i = 0; i < fileCount; i++)
                Marshal.DestroyStructure((IntPtr)((long)handle + i * size), typeof(MAPIHelperInterop.MapiFileDesc));
            Marshal.FreeHGlobal(handle);
        }

        #endregion

        #region MAPIHelperInterop

        internal class MAPIHelperInterop
        {
            public const int MAPI_LOGON_UI = 0x1;
            public const int MAPI_DIALOG = 0x8;

            /// <summary>
            /// It is a class, so passing it by value to MAPISendMail marshals a pointer to the
            /// structure. The field order and types follow the Simple MAPI MapiMessage layout.
            /// </summary>
            [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
            public class MapiMessage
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
            public struct MapiRecipDesc
            {
                public int Reserved;
                public int RecipientClass;
                public string Name;
                public string Address;
                public int eIDSize;
                public IntPtr EntryID;
            }

            [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
            public struct MapiFileDesc
            {
                public int Reserved;
                public int Flags;
                public int Position;
                public string PathName;
                public string FileName;
                public IntPtr FileType;
            }

            [DllImport("MAPI32.DLL", CharSet = CharSet.Ansi)]
            public static extern int MAPISendMail(IntPtr session, IntPtr hwnd, MapiMessage message, int flags, int reserved);
        }

        #endregion
    }
}
