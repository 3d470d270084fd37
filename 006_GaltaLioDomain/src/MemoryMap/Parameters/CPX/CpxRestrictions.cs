/*
 * Dword at fixed index 61 whose bit 0 is exposed as IsAllowUsersRemoteManagement; setting it
 * changes only that bit, and the constructor leaves Value as the base sets it.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxRestrictions : DwordParam
    {
        public bool IsAllowUsersRemoteManagement
        {
            get => (Value & AllowUsersRemoteManagementMask) == AllowUsersRemoteManagementMask;
            set => Value = value ? Value | AllowUsersRemoteManagementMask : Value & ~AllowUsersRemoteManagementMask;
        }

        private readonly uint AllowUsersRemoteManagementMask = 0x00000001;

        public CpxRestrictions() : base(61)
        {
            
        }
    }
}
