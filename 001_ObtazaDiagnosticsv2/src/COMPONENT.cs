/*
 * Keeps one ServerConnection in a static field shared by every caller; it must be assigned through
 * DataServer before being read, because the getter throws while the field is null.
 */
using System;
using Obtaza.Data.Core;
namespace Obtaza.Diagnostics.v2 
{
    public class Component
    {
        static ServerConnection _dataServer;
        public static ServerConnection DataServer
        {
            get
            {
                if (_dataServer == null) throw new Exception("DataServer is not set-up on library: Obtaza.Diagnostics.v2.Component.DataServer");
                return Component._dataServer; 
            }
            set { Component._dataServer = value; }
        }
        public Component()
        {
        }
    }
}
