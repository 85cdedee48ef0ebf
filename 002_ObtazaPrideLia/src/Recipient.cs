namespace Obtaza.PrideLia
{
    /// <summary>
    /// Recipient class.  Holds information about a message recipient
    /// </summary>
    public class Recipient
    {
        /// <summary>
        /// Recipient email address
        /// </summary>
        public string Address;

        /// <summary>
        /// Name of recipient (email display name)
        /// </summary>
        public string DisplayName;

        /// <summary>
        /// Recipient type (To, CC, BCC)
        /// </summary>
        public MapiMailMessage.RecipientType RecipientType = MapiMailMessage.RecipientType.To;

        #region methods

        /// <summary>
        /// Recipient constructor
        /// </summary>
        /// <param name="address">Recipients email address</param>
        public Recipient(string address)
        {
            // RecipientType keeps its field default of To here and in the address-and-name
            // constructor.
            Address = address;
        }

        /// <summary>
        /// Recipient constructor
        /// </summary>
        /// <param name="address">Recipients email address</param>
        /// <param name="displayName">Recipients name</param>
        public Recipient(string address, string displayName)
        {
            Address = address;
            DisplayName = displayName;
        }

        /// <summary>
        /// Recipient constructor
        /// </summary>
        /// <param name="address">Recipients email address</param>
        /// <param name="recipientType">Email recipient type To, CC, BCC</param>
        public Recipient(string address, MapiMailMessage.RecipientType recipientType)
        {
            Address = address;
            RecipientType = recipientType;
        }

        /// <summary>
        /// Recipient constructor
        /// </summary>
        /// <param name="address">Recipients email address</param>
        /// <param name="displayName">Recipients name</param>
        /// <param name="recipientType">Email recipient type To, CC, BCC</param>
        public Recipient(string address, string displayName, MapiMailMessage.RecipientType recipientType)
        {
            Address = address;
            DisplayName = displayName;
            RecipientType = recipientType;
        }

        #endregion

        #region InteropStuff

        /// <summary>
        /// Returns a representation of the current object that can be used with interop methods
        /// </summary>
        /// <returns>Native struct used with interop methods</returns>
        internal MapiMailMessage.MAPIHelperInterop.MapiRecipDesc GetInteropRepresentation()
        {
            MapiMailMessage.MAPIHelperInterop.MapiRecipDesc nativeStruct = new MapiMailMessage.MAPIHelperInterop.MapiRecipDesc();

            // if displayname is null use the address as the display name
            if (this.DisplayName == null)
            {
                // In this branch Address stays unset and only Name carries the address.
                nativeStruct.Name = this.Address;
            }
            else
            {
                nativeStruct.Name = this.DisplayName;
                // With a display name given, both Name and Address are filled.
                nativeStruct.Address = this.Address;
            }

            // Set the recipient class.  See the winMAPI spec for what the numbers mean
            nativeStruct.RecipientClass = (int)this.RecipientType;

            // The struct is returned by value. RecipientCollection copies it into unmanaged memory
            // with StructureToPtr.
            return nativeStruct;
        }

        #endregion
    }
}
