// Stand-in for AForge.Video.DirectShow.FilterCategory, FilterInfo and FilterInfoCollection: the
// list of capture devices of one category. This stand-in reaches no DirectShow device, so the
// collection of video input devices is empty.
using System;
using System.Collections.Generic;

namespace AForge.Video.DirectShow
{
    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86");
    }

    public class FilterInfo
    {
        public FilterInfo(string name, string monikerString)
        {
            Name = name;
            MonikerString = monikerString;
        }

        public string Name { get; }

        public string MonikerString { get; }
    }

    public class FilterInfoCollection : List<FilterInfo>
    {
        public FilterInfoCollection(Guid category)
        {
            AddRange(VideoCaptureDevice.FindDevices(category));
        }
    }
}
