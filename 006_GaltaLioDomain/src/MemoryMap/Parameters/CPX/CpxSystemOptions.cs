/*
 * Treats the dword at index 19 as thirteen system flags. Each bool property tests its own
 * single-bit mask against Value. On write it ORs that bit in, or clears it with AND-NOT, and
 * writes the full dword back, so the remaining bits keep their state. The constructor assigns no
 * Value, so initial flag states are whatever the base leaves.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSystemOptions : DwordParam
    {
        /// <summary>
        /// The masks fill bits 0 through 12 without gaps, one bit per flag. Bits 13 to 31 have no
        /// property, so setters always pass them through unchanged.
        /// </summary>
        const uint ShowFailuresHistoryWithSystemDiodeMask = 0x00000001;
        const uint IgnoreAtsFailureMask = 0x00000002;
        const uint RequestArmingConfirmationInCaseOfFailureMask = 0x00000004;
        const uint AccessToAlarmAndFaultMemoryRequiresAuthorizationMask = 0x00000008;
        const uint AlarmsAndInputsInterlockingStatesAreNotDisplayedMask = 0x00000010;
        const uint TemporaryKeyboardLockAfterThreeAccessFailuresMask = 0x00000020;
        const uint UseDuressCodeMask = 0x00000040;
        const uint ShowPartitionArmingModeInsteadOfInputsInterlockingStatesMask = 0x00000080;
        const uint PremisesLockMask = 0x00000100;
        const uint DefaultsRestoralLockMask = 0x00000200;
        const uint AllowQuickArmingWithoutUserAuthorizationMask = 0x00000400;
        const uint AfterDisarmingDisableAlarmHistoryNotificationMask = 0x00000800;
        const uint PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotagedMask = 0x00001000;

        public bool IsShowFailuresHistoryWithSystemDiode
        {
            get => (Value & ShowFailuresHistoryWithSystemDiodeMask) != 0;
            // Example: Value 0x06 gives 0x06 & 0x01 = 0, which reads false. Setting true computes
            // 0x06 | 0x01 = 0x07, and bits 1 and 2 stay set.
            set => Value = value ? Value | ShowFailuresHistoryWithSystemDiodeMask : Value & ~ShowFailuresHistoryWithSystemDiodeMask;
        }
        public bool IsIgnoreAtsFailure
        {
            get => (Value & IgnoreAtsFailureMask) != 0;
            set => Value = value ? Value | IgnoreAtsFailureMask : Value & ~IgnoreAtsFailureMask;
        }
        public bool IsRequestArmingConfirmationInCaseOfFailure
        {
            get => (Value & RequestArmingConfirmationInCaseOfFailureMask) != 0;
            set => Value = value ? Value | RequestArmingConfirmationInCaseOfFailureMask : Value & ~RequestArmingConfirmationInCaseOfFailureMask;
        }
        public bool IsAccessToAlarmAndFaultMemoryRequiresAuthorization
        {
            get => (Value & AccessToAlarmAndFaultMemoryRequiresAuthorizationMask) != 0;
            set => Value = value ? Value | AccessToAlarmAndFaultMemoryRequiresAuthorizationMask : Value & ~AccessToAlarmAndFaultMemoryRequiresAuthorizationMask;
        }
        public bool IsAlarmsAndInputsInterlockingStatesAreNotDisplayed
        {
            get => (Value & AlarmsAndInputsInterlockingStatesAreNotDisplayedMask) != 0;
            set => Value = value ? Value | AlarmsAndInputsInterlockingStatesAreNotDisplayedMask : Value & ~AlarmsAndInputsInterlockingStatesAreNotDisplayedMask;
        }
        
        public bool IsTemporaryKeyboardLockAfterThreeAccessFailures
        {
            get => (Value & TemporaryKeyboardLockAfterThreeAccessFailuresMask) != 0;
            set => Value = value ? Value | TemporaryKeyboardLockAfterThreeAccessFailuresMask : Value & ~TemporaryKeyboardLockAfterThreeAccessFailuresMask;
        }

        public bool IsUseDuressCode
        {
            get => (Value & UseDuressCodeMask) != 0;
            set => Value = value ? Value | UseDuressCodeMask : Value & ~UseDuressCodeMask;
        }

        public bool IsShowPartitionArmingModeInsteadOfInputsInterlockingStates
        {
            get => (Value & ShowPartitionArmingModeInsteadOfInputsInterlockingStatesMask) != 0;
            set => Value = value ? Value | ShowPartitionArmingModeInsteadOfInputsInterlockingStatesMask : Value & ~ShowPartitionArmingModeInsteadOfInputsInterlockingStatesMask;
        }

        public bool IsPremisesLock
        {
            get => (Value & PremisesLockMask) != 0;
            set => Value = value ? Value | PremisesLockMask : Value & ~PremisesLockMask;
        }

        public bool IsDefaultsRestoralLock
        {
            get => (Value & DefaultsRestoralLockMask) != 0;
            set => Value = value ? Value | DefaultsRestoralLockMask : Value & ~DefaultsRestoralLockMask;
        }

        public bool IsAllowQuickArmingWithoutUserAuthorization
        {
            get => (Value & AllowQuickArmingWithoutUserAuthorizationMask) != 0;
            // Example: with all thirteen flags on, Value is 0x1FFF. Setting this false gives
            // 0x1FFF & ~0x400 = 0x1BFF, and only bit 10 drops.
            set => Value = value ? Value | AllowQuickArmingWithoutUserAuthorizationMask : Value & ~AllowQuickArmingWithoutUserAuthorizationMask;
        }

        public bool IsAfterDisarmingDisableAlarmHistoryNotification
        {
            get => (Value & AfterDisarmingDisableAlarmHistoryNotificationMask) != 0;
            set => Value = value ? Value | AfterDisarmingDisableAlarmHistoryNotificationMask : Value & ~AfterDisarmingDisableAlarmHistoryNotificationMask;
        }

        public bool IsPreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged
        {
            get => (Value & PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotagedMask) != 0;
            // Bit 12 is the highest flag bit.
            set => Value = value ? Value | PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotagedMask : Value & ~PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotagedMask;
        }

        /// <summary>
        /// Only the index is passed to the base; no flag is set here.
        /// </summary>
        public CpxSystemOptions()
            : base(19)
        {
        }
    }
}
