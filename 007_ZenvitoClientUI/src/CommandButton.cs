/*
 * Defines dialog command buttons, each made of an id, display text from resources and a validation
 * flag, plus ten shared standard instances. Equals compares ids ignoring case, while the standard
 * checks and the sort compare references. As a result, only the shared instances count as
 * standard. GetNextStandardCommandButton fixes the order ApplyStandardSort uses to move standard
 * buttons to the front of an array.
 */
namespace Zenvito.Client.UI {
	using System;
	
	
	public class CommandButton {
		
		/// <summary>
		/// CommandLinkButton.Id stores its id in Tag behind this prefix.
		/// </summary>
		public const String CommandButtonTagPrefix = "COMMAND_ID=";
		
		private readonly String _id;
		
		private readonly String _command;
		
		private readonly Boolean _causesValidation;
		
		/// <summary>
		/// Only OK, Yes and Next are created with causesValidation true; the rest pass false.
		/// </summary>
		public static readonly CommandButton OK = new CommandButton("OK", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_OK, true);
		
		public static readonly CommandButton Yes = new CommandButton("Yes", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Yes, true);
		
		public static readonly CommandButton No = new CommandButton("No", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_No, false);
		
		public static readonly CommandButton Abort = new CommandButton("Abort", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Abort, false);
		
		public static readonly CommandButton Retry = new CommandButton("Retry", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Retry, false);
		
		public static readonly CommandButton Ignore = new CommandButton("Ignore", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Ignore, false);
		
		public static readonly CommandButton Cancel = new CommandButton("Cancel", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Cancel, false);
		
		public static readonly CommandButton Close = new CommandButton("Close", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Close, false);
		
		/// <summary>
		/// Back and Next wrap the resource text in arrow marks, so their Command differs from the
		/// bare resource string.
		/// </summary>
		public static readonly CommandButton Back = new CommandButton("Back", "< " + global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Back, false);
		
		public static readonly CommandButton Next = new CommandButton("Next", global::Zenvito.Client.UI.Windows.Properties.Resources.CommandButton_Next + " >", true);
		
		public CommandButton(String id, String command, Boolean causesValidation) {
			this._id = id;
			this._command = command;
			this._causesValidation = causesValidation;
		}
		
		public Boolean CausesValidation {
			get {
				return this._causesValidation;
			}
		}
		
		public String Id {
			get {
				return this._id;
			}
		}
		
		public String Command {
			get {
				return this._command;
			}
		}
		
		/// <summary>
		/// The exact runtime type must match, so a CommandLink never equals a CommandButton with
		/// the same id; ids are compared after ToLowerInvariant, so "ok" equals "OK".
		/// </summary>
		public override bool Equals(object obj) {
            if (obj == null || GetType() != obj.GetType()) {
                return false;
            }
            return String.Equals(Id.ToLowerInvariant(), (obj as CommandButton).Id.ToLowerInvariant());
		}
		
		public override int GetHashCode() {
            return Id.GetHashCode();
		}
		
		public override string ToString() {
            return Command;
		}
		
		/// <summary>Returns a value indicating whether the specified button is one of the standard CommandButton instances.</summary>
		/// <param name="button">The CommandButton to check.</param>
		public static Boolean IsStandardCommandButton(CommandButton button) {
			// These == tests compare references, so a new CommandButton with id "OK" returns false
			// here even though Equals would match it to OK.
			if (button == null) {
				return false;
			}
			if ((button == OK)) {
				return true;
			}
			if ((button == Yes)) {
				return true;
			}
			if ((button == No)) {
				return true;
			}
			if ((button == Back)) {
				return true;
			}
			if ((button == Next)) {
				return true;
			}
			if ((button == Abort)) {
				return true;
			}
			if ((button == Retry)) {
				return true;
			}
			if ((button == Ignore)) {
				return true;
			}
			if ((button == Cancel)) {
				return true;
			}
			if ((button == Close)) {
				return true;
			}
			return false;
		}
		
		/// <summary>Performs a bubbledown sort on the specified <see cref="CommandButton"/> array according to id. Order is 'OK', 'Yes', 'No', 'Back', 'Next', 'Abort', 'Retry', 'Ignore', 'Cancel', 'Close'.</summary>
		/// <param name="buttons">Array of CommandButtons to sort.</param>
		public static void ApplyStandardSort(ref CommandButton[] buttons) {
			if (buttons == null) {
				return;
			}
			if (buttons.Length == 0) {
				return;
			}
			// do a bubble sort
			Int32 i = 0;
			Int32 j = 0;
			// i is the next slot to fill and c is the standard button being sought; each pass
			// looks for c at or after i and swaps the first match into slot i.
			Int32 m = buttons.Length;
			CommandButton c = OK;
			for (i = 0; (i < m); i = (i + 1)) {
				Boolean found = false;
				for (j = i; (j < m); j = (j + 1)) {
					if ((buttons[j] == c)) {
						found = true;
						break;
					}
				}
				if (found) {
					CommandButton tmp = buttons[i];
					buttons[i] = buttons[j];
					buttons[j] = tmp;
				}
				else {
					// When c is absent the slot stays open: the decrement cancels the loop's
					// increment, so the next standard button is tried at the same i.
					i = (i - 1);
				}
				c = GetNextStandardCommandButton(c);
				// The sort stops after Close or once i reaches the length; non-standard buttons
				// and repeated standard instances are left after the sorted ones in whatever order
				// the swaps leave. Example: [Cancel, X, OK] becomes [OK, X, Cancel] when OK is
				// found at i = 0, then [OK, Cancel, X] when Cancel is found at i = 1.
				if ((c == null)) {
					return;
				}
			}
		}
		
		/// <summary>
		/// Returns null after Close and for any button that is not a shared instance, which ends
		/// the sort.
		/// </summary>
		private static CommandButton GetNextStandardCommandButton(CommandButton button) {
			if (button == null) {
				return null;
			}
			if ((button == OK)) {
				return Yes;
			}
			if ((button == Yes)) {
				return No;
			}
			if ((button == No)) {
				return Back;
			}
			if ((button == Back)) {
				return Next;
			}
			if ((button == Next)) {
				return Abort;
			}
			if ((button == Abort)) {
				return Retry;
			}
			if ((button == Retry)) {
				return Ignore;
			}
			if ((button == Ignore)) {
				return Cancel;
			}
			if ((button == Cancel)) {
				return Close;
			}
			if ((button == Close)) {
				return null;
			}
			return null;
		}
	}
}
