/*
 * Shows a camera preview dialog that reads a barcode and returns its text as the dialog result.
 * When the view appears, the first video input device is opened at the tallest resolution of at
 * least 800×600; if none qualifies, the camera is not started. Each frame goes to the ZXing reader
 * first. A successful decode stops the camera and closes the dialog with the text; otherwise the
 * frame is converted to a frozen WPF image and published in a NewImageMessage for display. Closing
 * the dialog detaches the frame handler and signals the camera to stop.
 */
using VALNOTEC.Config.Two.Desktop.Messages;
using BrabeTia.MvvmApp.ViewModels;
using AForge.Video;
using AForge.Video.DirectShow;
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Media.Imaging;
using ZXing;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    /// <summary>
    /// Prepare ignores the int navigation parameter; the string result is the decoded barcode text
    /// that the caller awaits.
    /// </summary>
    public class ScanQrCodeDesktopViewModel : BaseDialogViewModel<int, string>
    {
        bool _isStarted;
        public bool IsStarted
        {
            get => _isStarted;
            set => SetProperty(ref _isStarted, value);
        }

        readonly BarcodeReader _barcodeReader = new BarcodeReader();
        private FilterInfoCollection _videoDevices;
        private VideoCaptureDevice _videoDevice;
        private VideoCapabilities[] _videoCapabilities;

        public override void Prepare(int parameter)
        {
        }

        public override void ViewAppeared()
        {
            base.ViewAppeared();
            RefreshCam();
            if (IsStarted)
            {
                StartVideoDevice();
            }
        }

        private void RefreshCam()
        {
            _videoDevices = new FilterInfoCollection(FilterCategory.VideoInputDevice);
            // With no video input device a parameterless VideoCaptureDevice is created, so
            // _videoDevice is not null after this call.
            _videoDevice = _videoDevices.Count > 0 ? new VideoCaptureDevice(_videoDevices[0].MonikerString) : new VideoCaptureDevice();

            _videoCapabilities = _videoDevice.VideoCapabilities;

            // For example, capabilities 640×480, 1280×720 and 1920×1080 leave 1280×720 and
            // 1920×1080 after the filter, and the 1080-high one is chosen; with none left,
            // VideoResolution is null.
            _videoDevice.VideoResolution = _videoCapabilities.Where(videoCapabilities => videoCapabilities.FrameSize.Height >= 600 && videoCapabilities.FrameSize.Width >= 800).OrderByDescending(e => e.FrameSize.Height).FirstOrDefault();

            IsStarted = _videoDevice.VideoResolution is not null;
        }

        private void StartVideoDevice()
        {
            _videoDevice.NewFrame += VideoDevice_NewFrame;
            _videoDevice.Start();
        }

        public override Task CloseCommand()
        {
            StopVideoDevice();
            return base.CloseCommand();
        }

        private void StopVideoDevice()
        {
            // The handler is detached first so no further frame is decoded or published; dropping
            // the reference means capture can only start again after RefreshCam creates a new
            // device.
            _videoDevice.NewFrame -= VideoDevice_NewFrame;
            _videoDevice.SignalToStop();
            _videoDevice = null;
        }

        private async void VideoDevice_NewFrame(object sender, NewFrameEventArgs eventArgs)
        {
            // A frame that decodes is not shown; only frames without a readable code become
            // preview images.
            if (!await DecodeFrame(eventArgs.Frame))
            {
                BitmapImage bitmapImage = BitmapToImageSource(eventArgs.Frame);
                // Freezing lets the image, built on the camera's frame thread, be used by the UI
                // thread.
                bitmapImage.Freeze();

                _messenger.Publish(new NewImageMessage(this, bitmapImage));
            }
        }

        private async Task<bool> DecodeFrame(Bitmap bitmap)
        {
            Result result = null;
            try
            {
                // Any exception from the reader is swallowed and treated like a frame with no
                // barcode.
                result = _barcodeReader.Decode(bitmap);
            }
            catch { }

            string decodedString = result?.Text;
            if (decodedString != null)
            {
                _logger.Info($"{result.BarcodeFormat} {decodedString}");
                // Capture stops before the dialog closes, so no later frame can decode and close
                // it a second time.
                StopVideoDevice();
                await CloseCommand(decodedString);
                return true;
            }

            return false;
        }

        private BitmapImage BitmapToImageSource(Bitmap bitmap)
        {
            using MemoryStream memory = new MemoryStream();
            bitmap.Save(memory, ImageFormat.Bmp);
            memory.Position = 0;
            BitmapImage bitmapImage = new BitmapImage();
            bitmapImage.BeginInit();
            bitmapImage.StreamSource = memory;
            // OnLoad reads the whole stream during EndInit, which is needed because the
            // MemoryStream is disposed when this method returns.
            bitmapImage.CacheOption = BitmapCacheOption.OnLoad;
            bitmapImage.EndInit();

            return bitmapImage;
        }
    }
}
