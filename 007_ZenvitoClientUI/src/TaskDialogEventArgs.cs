#region Using Directives

using System;

#endregion

namespace Zenvito.Client.UI
{
    /// <summary>
    /// Provides data for the <see cref="TaskDialog.ButtonClick"/> event.
    /// </summary>
    public class TaskDialogEventArgs : EventArgs
    {
        #region Fields

        private readonly bool _verified;
        /// <summary>
        /// Defaults to "OK" only for the parameterless constructor; the other constructors
        /// overwrite it, even with null.
        /// </summary>
        private readonly string _result = "OK";

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="TaskDialogEventArgs"/> class.
        /// </summary>
        public TaskDialogEventArgs()
        {

        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TaskDialogEventArgs"/> class.
        /// </summary>
        /// <param name="result">The result code.</param>
        public TaskDialogEventArgs(string result)
            : this()
        {
            // Chained constructors apply field initializers first, so this assignment replaces the
            // "OK" default.
            this._result = result;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TaskDialogEventArgs"/> class.
        /// </summary>
        /// <param name="result">The result code.</param>
        /// <param name="verified">Whether the task is verified.</param>
        public TaskDialogEventArgs(string result, bool verified)
            : this(result)
        {
            // Unless set here, Verified stays false.
            this._verified = verified;
        }

        #endregion

        #region Properties (2)

        /// <summary>
        /// Gets the result code.
        /// </summary>
        public string Result
        {
            get
            {
                return _result;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the task is verified or not.
        /// </summary>
        public bool Verified
        {
            get
            {
                return _verified;
            }
        }

        #endregion
    }
}
