/*
 * Holds the Guids of the configuration and firmware tasks tracked as active, as settable, mutable
 * lists.
 */
using System;
using System.Collections.Generic;

namespace GaltaLio.Services
{
    public interface IServiceContext
    {
        List<Guid> ActiveConfigTasks { get; set; }
        List<Guid> ActiveFirmwareTasks { get; set; }
    }
}
