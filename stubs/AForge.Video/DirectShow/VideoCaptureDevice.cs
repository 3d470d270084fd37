// Stand-in for AForge.Video.DirectShow.VideoCaptureDevice and VideoCapabilities: a camera chosen by
// its moniker, its frame sizes, and frames raised through NewFrame while it runs. This stand-in
// reaches no camera: no device is found, a device has no capabilities, and Start fails.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace AForge.Video.DirectShow
{
    public class VideoCapabilities
    {
        public VideoCapabilities(Size frameSize)
        {
            FrameSize = frameSize;
        }

        public Size FrameSize { get; }
    }

    public class VideoCaptureDevice
    {
        public VideoCaptureDevice()
        {
        }

        public VideoCaptureDevice(string deviceMoniker)
        {
            Source = deviceMoniker;
        }

        public event NewFrameEventHandler NewFrame;

        public string Source { get; set; }

        /// <summary>The modes of the camera; a camera that is not found has none.</summary>
        public VideoCapabilities[] VideoCapabilities => new VideoCapabilities[0];

        public VideoCapabilities VideoResolution { get; set; }

        public bool IsRunning { get; private set; }

        public void Start()
        {
            if (string.IsNullOrEmpty(Source))
                throw new ArgumentException("Video source is not specified.");
            if (!FindDevices(FilterCategory.VideoInputDevice).Any(d => d.MonikerString == Source))
                throw new ApplicationException($"Video device {Source} is not found.");
            IsRunning = true;
        }

        public void SignalToStop()
        {
            IsRunning = false;
        }

        /// <summary>Devices of a category; DirectShow is not reached here, so none.</summary>
        internal static IEnumerable<FilterInfo> FindDevices(Guid category)
        {
            yield break;
        }
    }
}
