/*
 * Delegates for requesting service start and for silent processing events.
 */
using System;

namespace Obtaza.PrideLia.COVelmeria
{
    public delegate void RequestServiceStartEventHandler(Object sender, EventArgs e);

    public delegate void SageServiceSilentProcessEventHandler(Object sender, SageServiceSilentEventArgs e);
}
