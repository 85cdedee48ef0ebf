/*
 * Declares the status codes and event signatures used by the automatic import. The log and service
 * status enums share 1 to 3 for running, success and failure. The service status adds none, an
 * initialisation failure and an unexpected error.
 */
using System;
using System.Runtime.CompilerServices;
using System.Timers;
using Obtaza.Data.Core;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.DTS
{
    public enum AutoImportLogStatusEnum
    {
        Running = 1,
        Success = 2,
        Failure = 3
    }
    public enum AutoImportServiceStatusEnum
    {
        None = 0,
        Running = 1,
        Success = 2,
        /// <summary>
        /// Complete is another name for Success and has the same value 2, so both names compare
        /// equal.
        /// </summary>
        Complete = Success,
        Failure = 3,
        InitFailure = 4,
        UnexpectedError = 9
    }

    /// <summary>
    /// Kind of a day line under a shop log: the imported day count, an error or a warning.
    /// </summary>
    public enum AutoImportLogShopDayType
    {
        Success = 1,
        Error = 2,
        Warning = 3
    }

    /// <summary>
    /// The process events carry plain EventArgs. The per-shop events carry AutoImportEventArgs.
    /// </summary>
    public delegate void ProcessStartedEventHandler(object sender, EventArgs e);
    public delegate void ProcessEndedEventHandler(object sender, EventArgs e);
    public delegate void ShopStartedEventHandler(object sender, AutoImportEventArgs e);
    public delegate void ShopEndedEventHandler(object sender, AutoImportEventArgs e);
}
