/*
 * Holds the shared app settings: the selected connection type and id, the OSM connections, the
 * language and the theme. The constructor starts with an empty connection list and SpProg as the
 * type.
 */
using GaltaLio.Domain.Connection;
using GaltaLio.Models;
using System;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class AppConfigurationBase
    {
        public ConnectionType ConnectionType { get; set; }
        public Guid ConnectionId { get; set; }
        public ICollection<OsmConnection> OsmConnections { get; set; }
        public string LanguageShortcut { get; set; }
        public ThemeColor Theme { get; set; }


        protected AppConfigurationBase()
        {
            OsmConnections = new List<OsmConnection>();
            ConnectionType = ConnectionType.SpProg;
        }
    }
}
