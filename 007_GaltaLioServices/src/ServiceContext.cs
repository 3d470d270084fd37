/*
 * Holds the ids of active configuration tasks and active firmware tasks in two lists, each
 * starting empty.
 */
using System;
using System.Collections.Generic;


namespace GaltaLio.Services
{
    public class ServiceContext: IServiceContext
    {
        public List<Guid> ActiveConfigTasks { get; set; } = new List<Guid>();
        public List<Guid> ActiveFirmwareTasks { get; set; } = new List<Guid>();
    }
}
