namespace Obtaza.Windows.Forms.v2.MAPIMail
{
    /// <summary>
    /// A mail handed to the system's mail client through Simple MAPI: the add-on's MapiMailMessage.
    /// </summary>
    public class MapiMailMessage : Obtaza.PrideLia.MapiMailMessage
    {
        public MapiMailMessage(string subject, string body) : base(subject, body)
        {
        }
    }
}
