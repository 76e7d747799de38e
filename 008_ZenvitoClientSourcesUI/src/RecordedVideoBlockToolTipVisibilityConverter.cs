/*
 * Turns a bound value into the visibility of a recorded video block's tooltip: Visible only for a
 * RecordedVideoBlock with at least one image, Hidden for anything else.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Globalization;
using System.Diagnostics;

namespace Zenvito.Client.Sources.UI
{
    class RecordedVideoBlockToolTipVisibilityConverter : IValueConverter
    {
            
            public object Convert(object value, Type targetType, object parameter, CultureInfo culture) 
            {
                if (value is RecordedVideoBlock)
                { try 
                    {  RecordedVideoBlock block = value as RecordedVideoBlock;
                        // A block with no images, null, or any other type yields Hidden, which
                        // keeps the layout space, unlike Collapsed.
                        if (block.TotalImageCount > 0)
                        {
                            return Visibility.Visible;
                        }
                    }
                    catch (Exception)//i.e. casting error
                    {
                        // An exception while reading the block is written to trace output, and the
                        // method falls through to Hidden.
                        Trace.WriteLine("Exception converting RecordedVideoBlock to Visibility ");
                    }
                    
                }
                else
                    return Visibility.Hidden;
                return Visibility.Hidden;
            }

            // Do not support ConvertBack
            public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) 
            { 
                // Binding.DoNothing makes WPF leave the source unchanged, so a two-way binding
                // never writes back.
                return Binding.DoNothing;
            }
        
    }
}
