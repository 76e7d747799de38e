namespace Zenvito.Client.Sources.UI.Controls
{
    using System.Windows;
    using System.Windows.Controls;
    
    /// <summary>
    /// Interaction logic for SmartSearchSetupPanel.xaml
    /// </summary>
    public partial class SmartSearchSetupPanel : UserControl
    {
        /// <summary>
        /// This delegate is called upon a slider event
        /// </summary>
        /// <param name="aSensitivity">new value of slider</param>
        public delegate void SliderValueChangedEvent(int aSensitivity);

        /// <summary>
        /// This delegate is called upon a button click event.
        /// </summary>
        public delegate void ButtonClickedEvent();

        /// <summary>
        /// This event is fired upon a slider change.
        /// </summary>
        public event SliderValueChangedEvent SensitivityValueChangeEvent;
        
        /// <summary>
        /// This function is called when the Invert button is clicked
        /// </summary>
        public event ButtonClickedEvent InvertMaskClicked;

        /// <summary>
        /// This function is called when the Clear button is clicked
        /// </summary>
        public event ButtonClickedEvent ClearMaskClicked;

        /// <summary>
        /// Initialize a new instance of the SmartSearchSetupPanel class.
        /// </summary>
        public SmartSearchSetupPanel()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Gets or sets the sensitivity.
        /// </summary>
        public int Sensitivity
        {
            get
            {
                // The result is a percentage of Maximum, truncated. With Maximum 100 it equals the
                // slider value; with Maximum 200 and Value 150 it would be 75.
                return (int)(sliderSensitivity.Value * 100 / sliderSensitivity.Maximum);
            }

            set
            {
                // Out-of-range values are ignored, not clamped. The setter takes a slider value
                // and the getter returns a percentage, which agree only while Maximum is 100.
                if ((value >= sliderSensitivity.Minimum) && (value <= sliderSensitivity.Maximum))
                {
                    sliderSensitivity.Value = (double)value;
                }
            }
        }

        /// <summary>
        /// Clicked event handler for the invert sensitivyt button
        /// </summary>
        /// <param name="sender">the objec which raised the event</param>
        /// <param name="e">the arguments for the event</param>
        private void OnButtonInvertClick(object sender, RoutedEventArgs e)
        {
            if (this.InvertMaskClicked != null)
            {
                this.InvertMaskClicked();
            }
        }
        
        /// <summary>
        /// Clicked event handler for the clear sensitivyt button
        /// </summary>
        /// <param name="sender">the objec which raised the event</param>
        /// <param name="e">the arguments for the event</param>
        private void OnButtonClearClick(object sender, RoutedEventArgs e)
        {
            if (this.ClearMaskClicked != null)
            {
                this.ClearMaskClicked();
            }
        }

        /// <summary>
        /// Slider changed event handler
        /// </summary>
        /// <param name="sender">the objec which raised the event</param>
        /// <param name="e">the arguments for the event</param>
        private void OnSliderSensitivityChanged(object sender, RoutedEventArgs e)
        {
            // The label is updated before subscribers are told, and the value they receive is the
            // same truncated percentage that is shown.
            this.textBoxPercentage.Content = this.Sensitivity + "%";

            if (this.SensitivityValueChangeEvent != null)
            {
                this.SensitivityValueChangeEvent(this.Sensitivity);
            }
        }
    }
}
