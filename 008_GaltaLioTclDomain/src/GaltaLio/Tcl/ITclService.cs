/*
 * Converts a configuration input model into MultiData results, either as a sequence or as a single
 * test configuration.
 */
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.MultiData;

namespace GaltaLio.Tcl
{
    public interface ITclService
    {
        IEnumerable<MultiData> Convert(SmartHomeConfigurationInputModel inputModel);

        MultiData ConvertTestConfiguration(SmartHomeConfigurationInputModel inputModel);
    }
}
