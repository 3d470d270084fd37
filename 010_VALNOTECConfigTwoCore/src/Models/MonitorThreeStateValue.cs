using BrabeTia.MvvmApp.Services;
using GaltaLio.Utils;
using MvvmCross.ViewModels;
using System.Drawing;

namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Displays some value in specific form - with different colors for different values
    /// </summary>
    public class MonitorThreeStateValue : MvxNotifyPropertyChanged
    {
        #region fields

        private readonly IColorService _colorService;
        private double _lowValue;
        private double _mediumValue;
        private double _highValue;
        private double _value;
        private string _valueInfo;
        private Color _foreground;

        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="colorService">service for getting color/resources</param>
        public MonitorThreeStateValue(IColorService colorService)
        {
            _colorService = colorService;
            Foreground = default(Color);
            ValueInfo = string.Empty;
        }

        #region properties

        /// <summary>
        /// ceilling of the lower range of value. Colored with red
        /// </summary>
        public double LowValue
        {
            get => _lowValue;
            set
            {
                _lowValue = value;
                // Only a notification is raised; Foreground is recomputed on the next Value
                // assignment, not here.
                RaisePropertyChanged(() => Value);
            }
        }

        /// <summary>
        /// ceilling of the medium range of value. Colored with orange
        /// </summary>
        public double MediumValue
        {
            get => _mediumValue;
            set
            {
                _mediumValue = value;
                RaisePropertyChanged(() => Value);
            }
        }

        /// <summary>
        /// ceilling of the High range of value. Colored with green.
        /// </summary>
        public double HighValue
        {
            get => _highValue;
            set
            {
                _highValue = value;
                RaisePropertyChanged(() => Value);
            }
        }

        /// <summary>
        /// the value itself
        /// </summary>
        public double Value
        {
            get => _value;
            set
            {
                // set different color according to the ranges. The ranges are: - infinity to Low,
                // then to Medium, then High, then infinity
                Foreground = value <= _lowValue
                    ? _colorService.GetColor("MonitorTextColorRed")
                    : value <= _mediumValue
                        ? _colorService.GetColor("MonitorTextColorOrange")
                        : value <= _highValue
                            ? _colorService.GetColor("MonitorTextColorGreen")
                            : _colorService.GetColor("MonitorTextColorBlack");
                // Foreground is set before the value, so it updates even when the same value is
                // assigned again.
                SetProperty(ref _value, value);

                RaisePropertyChanged(() => DisplayedData); // it affects also display data property
            }
        }

        /// <summary>
        /// what else should be displayed after the value
        /// </summary>
        public string ValueInfo
        {
            get => _valueInfo;
            set
            {
                SetProperty(ref _valueInfo, value);
                RaisePropertyChanged(() => DisplayedData); //it affects also display data property
            }
        }

        /// <summary>
        /// Text color
        /// </summary>
        public Color Foreground
        {
            get => _foreground;
            set => SetProperty(ref _foreground, value);
        }

        /// <summary>
        /// How the data is displayed. It combines Value and ValueInfo properties. Standard property for binding.
        /// </summary>
        public string DisplayedData => $"{Value:F1}{ValueInfo}";
        #endregion
    }

    public class MonitorThreeStateValueSignal : MonitorThreeStateValue
    {
        public MonitorThreeStateValueSignal(IColorService colorService) : base(colorService) { }

        /// <summary>
        /// This hides rather than overrides the base member, so code that binds through the base
        /// type still shows the F1 number.
        /// </summary>
        public new string DisplayedData => $"{Functions.ValueToPercentString((int)Value, false)}{ValueInfo}";
    }
}
