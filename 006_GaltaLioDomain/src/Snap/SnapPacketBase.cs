/*
 * Maps single protocol characters to Snap enums and back, and defines the base class for Snap
 * packets. Each char-to-enum method returns a fallback value for unknown characters, and each
 * enum-to-char method returns a fallback character for values it does not list, so round trips
 * hold only for the listed pairs. SnapPacketBase writes the packet Name first and, when reading a
 * reply, checks that the same name comes back. Subclasses that call the base method first then
 * read or write their own fields after the name. Virtual members let subclasses turn off
 * acknowledgement, change cancellation or ignore errors.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using System;
using System.IO;
using System.Text;

namespace GaltaLio.Domain.Snap
{
   public static class SnapEnumParser
   {
      public static SnapL_Error CharAsSnapError(this char c)
      {
         switch (c)
         {
            case 'F':
               return SnapL_Error.ERROR_F;
            case 'N':
               return SnapL_Error.ERROR_N;
            case 'I':
               return SnapL_Error.ERROR_I;
            case 'S':
               return SnapL_Error.ERROR_S;
            case 'T':
               return SnapL_Error.ERROR_T;
            case 'E':
               return SnapL_Error.ERROR_E;
            case 'C':
               return SnapL_Error.ERROR_C;
            case 'R':
               return SnapL_Error.ERROR_R;
            case 'D':
               return SnapL_Error.ERROR_D;
            case 'H':
               return SnapL_Error.ERROR_H;
         }
         // Any character outside the ten listed, including lower-case letters, yields Unknown.
         return SnapL_Error.Unknown;
      }

      public static char SnapErrorAsChar(this SnapL_Error error)
      {
         switch (error)
         {
            case SnapL_Error.ERROR_F:
               return 'F';
            case SnapL_Error.ERROR_N:
               return 'N';
            case SnapL_Error.ERROR_I:
               return 'I';
            case SnapL_Error.ERROR_S:
               return 'S';
            case SnapL_Error.ERROR_T:
               return 'T';
            case SnapL_Error.ERROR_E:
               return 'E';
            case SnapL_Error.ERROR_C:
               return 'C';
            case SnapL_Error.ERROR_R:
               return 'R';
            case SnapL_Error.ERROR_D:
               return 'D';
            case SnapL_Error.ERROR_H:
               return 'H';               
         }

         // Unknown and any unlisted value give the null character '\0' instead of throwing.
         return '\0';
      }

      /// <summary>
      /// Case matters: 'o' and 'h' are lower-case while the other four letters are upper-case, and
      /// any other character gives Unknown.
      /// </summary>
      public static SnapL_DeviceType CharAsDeviceType(this char c)
      {
         switch (c)
         {
            case 'o':
               return SnapL_DeviceType.DEVICE_o;
            case 'U':
               return SnapL_DeviceType.DEVICE_U;
            case 'Z':
               return SnapL_DeviceType.DEVICE_Z;
            case 'R':
               return SnapL_DeviceType.DEVICE_R;
            case 'h':
               return SnapL_DeviceType.DEVICE_h;
            case 'A':
               return SnapL_DeviceType.DEVICE_A;
            default:
               return SnapL_DeviceType.Unknown;
         }
      }

      public static char DeviceTypeAsChar(this SnapL_DeviceType device)
      {
         switch (device)
         {
            case SnapL_DeviceType.DEVICE_o:
               return 'o';
            case SnapL_DeviceType.DEVICE_U:
               return 'U';
            case SnapL_DeviceType.DEVICE_Z:
               return 'Z';
            case SnapL_DeviceType.DEVICE_R:
               return 'R';
            case SnapL_DeviceType.DEVICE_h:
               return 'h';
            case SnapL_DeviceType.DEVICE_A:
               return 'A';
            default:
               return '\0';
         }
      }

      /// <summary>
      /// An unrecognized character falls back to Normal, the same result as 'n', so an unknown mode
      /// cannot be told apart from normal mode.
      /// </summary>
      public static SnapL_ControlPanelMode CharAsControlPanelMode(this char c)
      {
         switch (c)
         {
            case 'n':
               return SnapL_ControlPanelMode.Normal;
            case 'a':
               return SnapL_ControlPanelMode.PairUnpair;
            case 'p':
               return SnapL_ControlPanelMode.PairSmart;
            case 'u':
               return SnapL_ControlPanelMode.UnpairSmart;
            case 'd':
               return SnapL_ControlPanelMode.Detect;
            case 'r':
               return SnapL_ControlPanelMode.DetectNext;
            default:
               return SnapL_ControlPanelMode.Normal;
         }
      }

      public static char ControlPanelModeAsChar(this SnapL_ControlPanelMode mode)
      {
         switch (mode)
         {
            case SnapL_ControlPanelMode.Normal:
               return 'n';
            case SnapL_ControlPanelMode.PairUnpair:
               return 'a';
            case SnapL_ControlPanelMode.PairSmart:
               return 'p';
            case SnapL_ControlPanelMode.UnpairSmart:
               return 'u';
            case SnapL_ControlPanelMode.Detect:
               return 'd';
            case SnapL_ControlPanelMode.DetectNext:
               return 'r';
            default:
               // Values outside the six modes give '\0'.
               return '\0';
         }
      }

      public static SmartDeviceClass CharAsSmartDeviceClass(this char c)
      {
         switch (c)
         {
            case 'T':
               return SmartDeviceClass.Thermostat;
            case 'W':
               return SmartDeviceClass.Wallplug;
            case 'D':
               return SmartDeviceClass.Dimmer;
            case 'K':
               return SmartDeviceClass.DoorWindow;
            case 'P':
               return SmartDeviceClass.PIR;

            default:
               return SmartDeviceClass.Unknown;
         }
      }

      public static char SmartDeviceClassAsChar(this SmartDeviceClass smartGroup)
      {
         switch (smartGroup)
         {
            case SmartDeviceClass.Thermostat:
               return 'T';
            case SmartDeviceClass.Wallplug:
               return 'W';
            case SmartDeviceClass.Dimmer:
               return 'D';
            case SmartDeviceClass.DoorWindow:
               return 'K';
            case SmartDeviceClass.PIR:
               return 'P';
            default:
               // Unlisted classes, including Unknown, give 'U', which CharAsSmartDeviceClass maps
               // back to Unknown through its default branch.
               return 'U';
         }
      }

      /// <summary>
      /// Resolves a character that follows a section already decoded as InputData, OutputData or
      /// Z_Wave_Data. The same letter means different things under each base: 'd' gives
      /// InputData_Delay under InputData and OutputData_Duration under OutputData. Any other base
      /// type returns Unknown.
      /// </summary>
      public static SectionType CharAsSectionTypeInner(this char c, SectionType baseType)
      {
         switch (baseType)
         {
            case SectionType.InputData:
               switch (c)
               {
                  // 'n', 'p' and 'q' are accepted under InputData but have no sub-section of their
                  // own, so they end as Unknown, like unlisted characters.
                  case 'n':
                  case 'p':
                  case 'q':
                     break;
                  case 'd':
                     return SectionType.InputData_Delay;
                  case 's':
                     return SectionType.InputData_Sensitivity;
                  case 'o':
                     return SectionType.InputData_Options;
                  case 'm':
                     return SectionType.InputData_Mode;
                  case 'r':
                     return SectionType.InputData_ResponseType;
                  case 'i':
                     return SectionType.InputData_InterlockingDisruptions;
               }
               break;
            case SectionType.OutputData:
               switch (c)
               {
                  case 'd':
                     return SectionType.OutputData_Duration;
                  case 't':
                     return SectionType.OutputData_Type;
                  case 'o':
                     return SectionType.OutputData_Options;
                  case 'e':
                     return SectionType.OutputData_EmergencyButtons;
               }
               break;
            case SectionType.Z_Wave_Data:
               switch (c)
               {
                  // These four letters give the same results as in CharAsSectionType, so Z-Wave
                  // data sub-sections decode the same whichever method is used.
                  case 'T':
                     return SectionType.Z_Wave_Data_Type;
                  case 'D':
                     return SectionType.Z_Wave_Data_Id;
                  case 'M':
                     return SectionType.Z_Wave_Data_Manufacturer;
                  case 'R':
                     return SectionType.Z_Wave_Data_Rule;
               }
               break;
         }

         return SectionType.Unknown;
      }

      /// <summary>
      /// Top-level decoding is case-sensitive and independent of the inner one: 'd' is Inactive
      /// here but Delay or Duration in CharAsSectionTypeInner. Unlisted characters give Unknown.
      /// </summary>
      public static SectionType CharAsSectionType(this char c)
      {
         switch (c)
         {
            case 'e':
               return SectionType.Active;
            case 'd':
               return SectionType.Inactive;
            case 'N':
               return SectionType.SerialNumber;
            case 'n':
               return SectionType.Name;
            case 'a':
               return SectionType.Number;
            case 'i':
               return SectionType.LineIn;
            case 'o':
               return SectionType.LineOut;
            case 's':
               return SectionType.SyncNumber;
            case 'r':
               return SectionType.RadioNumber;
            case 'u':
               return SectionType.UserNumber;
            case 'p':
               return SectionType.Partitions;
            case 'b':
               return SectionType.RemoteFunction;
            case 'g':
               return SectionType.SignalLED;
            case 'f':
               return SectionType.VeryFrequentAlarms;
            case 'T':
               return SectionType.Z_Wave_Data_Type;
            case 'D':
               return SectionType.Z_Wave_Data_Id;
            case 'M':
               return SectionType.Z_Wave_Data_Manufacturer;
            case 'R':
               return SectionType.Z_Wave_Data_Rule;
            case 'C':
               return SectionType.Z_WAVE_Class;
            case 'B':
               return SectionType.Z_WAVE_BasicState;
            case 'L':
               return SectionType.Z_WAVE_DimmerLevel;
            case 'A':
               return SectionType.Z_WAVE_AlarmState;
            case 'H':
               return SectionType.Z_WAVE_TemperatureCurrent;
            case 'P':
               return SectionType.Z_WAVE_TemperatureSet;
            case 'c':
               return SectionType.Z_WAVE_AdvancedParameter;
            case 'J':
               return SectionType.Z_WAVE_PowerLevel;
            case 'I':
               // 'I', 'O' and 'h' return the three base types that CharAsSectionTypeInner accepts
               // for decoding the next character.
               return SectionType.InputData;
            case 'O':
               return SectionType.OutputData;
            case 'Z':
               return SectionType.NameOutputWired;
            case 'X':
               return SectionType.NameOutputWireless;
            case 'F':
               return SectionType.RemoteFunctionsMasked;
            case 'h':
               return SectionType.Z_Wave_Data;
            default:
               return SectionType.Unknown;
         }
      }
   }

   public abstract class SnapPacketBase : ISerializable
   {
      /// <summary>
      /// True by default, meaning a reply is expected; it is get-only, so only an override such as
      /// the one in SnapPacket_Data can change it.
      /// </summary>
      public virtual bool WithAck { get; } = true;

      public virtual bool Cancellable { get; set; } = true;

      /// <summary>
      /// False by default; SnapPacket_C_Programming overrides it to start as true.
      /// </summary>
      public virtual bool IgnoreAllErrors { get; set; }

      public abstract string Name { get;  }

      public virtual string ReadName { get; protected set; }

      protected SnapPacketBase()
      {
      }

      /// <summary>
      /// Reads as many bytes as Name has characters and compares them as UTF-8, so names are
      /// assumed to take one byte per character; an empty Name reads nothing and always passes.
      /// </summary>
      public virtual void Deserialize(BinaryReader reader)
      {
         var readName = reader.ReadBytes(Name.Length);
         if (Encoding.UTF8.GetString(readName) != Name)
         {
            // On a mismatch the name bytes have already been consumed, and the SnapException
            // carries a FormatException as its inner exception.
            throw new SnapException("Wrong response packet name", new FormatException());
         }
      }

      public virtual void Serialize(BinaryWriter writer)
      {
         // Callers hand in a BinaryWriterString, which writes the name's bytes with no length prefix.
         writer.Write(Name);
      }

      /// <summary>
      /// Returns true for any packet; an override can reject replies that belong to a different
      /// request.
      /// </summary>
      public virtual bool MatchesSentPacket(SnapPacketBase sentPacket)
      {
         return true;
      }
   }
}
