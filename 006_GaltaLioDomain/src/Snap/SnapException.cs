/*
 * Exception type for Snap protocol errors, such as a reply whose packet name does not match the
 * request.
 */
using System;

namespace GaltaLio.Domain.Snap
{
   public class SnapException : Exception
   {
      public SnapException(string message) : base(message)
      {
      }

      public SnapException(string message, Exception innerException) : base(message, innerException)
      {
      }

   }
}
