/*
 * Extends a command button with optional explanation text and a NoGlyph flag, both settable after
 * construction. The CommandLinkButton(CommandLink) constructor copies Command, Explanation, Id and
 * NoGlyph from it.
 */
namespace Zenvito.Client.UI {
	using System;
	using System.Windows.Forms;
	using System.Windows.Forms.VisualStyles;
	
	
	public class CommandLink : CommandButton {
		
		private String _explanation;
		
		private Boolean _noGlyph;
		
		public CommandLink(String id, String command, Boolean causesValidation) : 
				base(id, command, causesValidation) {
		}
		
		/// <summary>
		/// Each longer constructor chains to the shorter one; fields it does not receive keep their
		/// defaults, null and false.
		/// </summary>
		public CommandLink(String id, String command, String explanation, Boolean causesValidation) : 
				this(id, command, causesValidation) {
			this._explanation = explanation;
		}
		
		public CommandLink(String id, String command, String explanation, Boolean noGlyph, Boolean causesValidation) : 
				this(id, command, explanation, causesValidation) {
			this._noGlyph = noGlyph;
		}
		
		public String Explanation {
			get {
				return this._explanation;
			}
			set {
				this._explanation = value;
			}
		}
		
		public Boolean NoGlyph {
			get {
				return this._noGlyph;
			}
			set {
				this._noGlyph = value;
			}
		}
	}
}
