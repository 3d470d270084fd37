/*
 * Static stopwatch shared by all callers: SetTime marks the start, then each GetTime reports time
 * since start and since the previous GetTime.
 */
using System;
using System.Runtime.CompilerServices;

namespace GaltaLio.Utils
{
    public static class Timer
    {
        private static DateTime _startTime;
        private static DateTime _lastTime;

        public static string GetTime(DateTime time)
        {
            var result = string.Format("{0:g} - {1:g}", time.Subtract(_startTime), time.Subtract(_lastTime));

            // Moves the reference point so the next call shows only the new interval.
            _lastTime = time;

            return result;
        }

        public static void SetTime(DateTime time)
        {
            _startTime = time;
            _lastTime = time;
        }
    }
}
