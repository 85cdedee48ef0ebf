using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace Obtaza.PrideLia
{
    /// <summary>
    /// Typed recipient list. Every Add overload builds a Recipient, and the indexer casts back to
    /// Recipient.
    /// </summary>
    public class RecipientCollection : CollectionBase
    {
        public void Add(Recipient value)
        {
            this.List.Add(value);
        }

        public void Add(string address)
        {
            this.Add(new Recipient(address));
        }

        public void Add(string address, string displayName)
        {
            this.Add(new Recipient(address, displayName));
        }

        public void Add(string address, MapiMailMessage.RecipientType recipientType)
        {
            this.Add(new Recipient(address, recipientType));
        }

        public void Add(string address, string displayName, MapiMailMessage.RecipientType recipientType)
        {
            this.Add(new Recipient(address, displayName, recipientType));
        }

        public Recipient this[int index]
        {
            get
            {
                return ((Recipient)List[index]);
            }
        }

        /// <summary>
        /// Returns and interop representation of a message recipient collection
        /// </summary>
        /// <returns></returns>
        internal InteropRecipientCollection GetInteropRepresentation()
        {
            // The caller owns the result and must Dispose it to free the unmanaged block. It is a
            // struct, so copies share the handle and only one copy may be disposed.
            return new InteropRecipientCollection(this);
        }

        #region InteropRecipientCollection Struct

        internal struct InteropRecipientCollection : IDisposable
        {
            private IntPtr _handle;
            private int _count;

            public InteropRecipientCollection(RecipientCollection outer)
            {
                // The count is taken once here. Recipients added later are neither marshalled nor
                // destroyed.
                this._count = outer.Count;

                // No recipients, bail out
                if (this._count == 0)
                {
                    // Set this to null and bail out.  Using a null pointer is the
                    // way to indicate "no recipients" to MAPI.
                    this._handle = IntPtr.Zero;
                    return;
                }

                // Get the size of the interop struct
                int size = Marshal.SizeOf(typeof(MapiMailMessage.MAPIHelperInterop.MapiRecipDesc));

                // allocate enough memory in the unmanaged heap for all the addresses
                _handle = Marshal.AllocHGlobal(_count * size);

                // loop over each item in the outer collection and copy the data into the
                // unmanged memory
                long current = (long)_handle;

                // Entries are laid out back to back. With 3 recipients of size S, the block is 3*S
                // bytes and entry i starts at handle + i*S.
                foreach (object item in outer)
                {
                    // move the data that makes up the native struct into unmanaged memory
                    // where it can be passed to mapi.  The integer value passed as the
                    // second argument is effectively a pointer to unmanged memory.
                    Marshal.StructureToPtr(((Recipient)item).GetInteropRepresentation(), (IntPtr)current, false);

                    // Increment the pointer
                    current = current + size;
                }
            }

            public IntPtr Handle
            {
                get { return (_handle); }
            }

            #region IDisposable Members

            public void Dispose()
            {
                // if handle is null, just bail out
                if (_handle != IntPtr.Zero)
                {
                    // Get the size of the interop struct
                    Type type = typeof(MapiMailMessage.MAPIHelperInterop.MapiRecipDesc);
                    // Must match the size used when the block was built, or the walk below lands
                    // between entries.
                    int size = Marshal.SizeOf(type);

                    // Marshal handle to int so pointer addition can be performed easily.
                    long current = (long)_handle;

                    // Walk through memory buffer destroying structs as we go since we allocated
                    // the memory, we are responsible for cleaning it up.
                    for (int i = 0; i < _count; i++)
                    {
                        // Destory the allocated structs
                        Marshal.DestroyStructure((IntPtr)current, type);
                        // DestroyStructure frees the strings StructureToPtr allocated for each
                        // entry, so it has to run before the block itself is freed.
                        current = current + size;
                    }

                    // Free the allocated memory itself
                    Marshal.FreeHGlobal(_handle);
                    // Clearing the handle makes a second Dispose on this same copy do nothing.
                    _handle = IntPtr.Zero;
                    _count = 0;
                }
            }

            #endregion
        }

        #endregion
    }
}
