/*
 * Finds free wired output slots on the observable device in the shared data context, and reports
 * the maximum and current number of wired outputs.
 */
using System;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;

namespace GaltaLio.Services
{
    public class WiredOutputService : IWiredOutputService
    {
        private readonly IDataContext _context;

        public WiredOutputService(IDataContext context)
        {
            _context = context;
        }

        /// <summary>
        /// A slot is free when neither a wired output nor a smart device output's LineOut uses it.
        /// For example, with 8 slots, outputs 0 and 1, and a smart device on 2, this returns 3. It
        /// throws when no slot is free.
        /// </summary>
        public ushort GetFirstIndex()
        {
            var idsOut = Enumerable.Range(0, _context.ObservableDevice.Counts.WiredOutputs)
                      .Except(_context.ObservableDevice.WiredOutputs.Select(e => (int)e.Id))
                      .Except(_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceOutput>().Select(el => el.LineOut));

            if (idsOut.Any())
            {
                return (ushort)idsOut.First();
            }

            throw new MissingFieldException(Resource.AllWiredOutputsAreOccupied);
        }

        public int GetMaxCountWired()
        {
            return _context.ObservableDevice.Counts.WiredOutputs;
        }

        public int GetCurrentCountWired()
        {
            return _context.ObservableDevice.WiredOutputs.Count;
        }
    }
}
