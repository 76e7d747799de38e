using Zenvito.Client.UI.Windows.Properties;
using Microsoft.Win32.SafeHandles;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// Layout engine that generates GUI for Task Dialogs
	/// </summary>
	public class WinTaskDialogLayoutEngine
	{
		/// <summary>minimum height of text controls</summary>
		public const int MinTextHeight							= 23;
		
		/// <summary>minimum width for buttons</summary>
		public const int MinButtonWidth							= 32;

		/// <summary>the GUID key for the main instruction label</summary>
		private const string KEY_LabelMainInstruction			= "LABEL_MAIN_INSTRUCTION";
		/// <summary>the GUID key for the content label</summary>
		private const string KEY_LabelContent					= "LABEL_CONTENT";
		/// <summary>the GUID key for the expanded information label</summary>
		private const string KEY_LabelExpandedInformation		= "LABEL_EXPANDED_INFORMATION";
		/// <summary>the GUID key for the footer label</summary>
		private const string KEY_LabelFooter					= "LABEL_FOOTER";
		/// <summary>the GUID key for the expanded text label</summary>
		private const string KEY_LabelExpandedText				= "LABEL_EXPANDED_TEXT";
		/// <summary>the GUID key for the collapsed text label</summary>
		private const string KEY_LabelCollapsedText				= "LABEL_COLLAPSED_TEXT";
		/// <summary>the GUID key for the verification label</summary>
		private const string KEY_LabelVerification				= "LABEL_VERIFICATION";
		/// <summary>the GUID key for the seperator label (just above footer)</summary>
		private const string KEY_Seperator1						= "SEPERATOR_1";
		/// <summary>the GUID key for the seperator label (just above content)</summary>
		private const string KEY_Seperator2						= "SEPERATOR_2";
		/// <summary>the GUID key for the seperator label (above back button)</summary>
		private const string KEY_Seperator3						= "SEPERATOR_3";
		/// <summary>the GUID key for the Chevron Button</summary>
		private const string KEY_ButtonChevron					= "BUTTON_CHEVRON";
		/// <summary>the GUID key for the Verification checkbox</summary>
		private const string KEY_CheckVerification				= "CHECK_VERIFICATION";
		/// <summary>the GUID key for the panel containing the back command button</summary>
		private const string KEY_PanelBackCommandButton			= "PANEL_BACK_COMMAND_BUTTON";
		/// <summary>the GUID key for the panel containing the command links</summary>
		private const string KEY_PanelCommandLink				= "PANEL_COMMAND_LINK";
		/// <summary>the GUID key for the panel containing the command buttons</summary>
		private const string KEY_PanelCommandButton				= "PANEL_COMMAND_BUTTON";
		/// <summary>the GUID key for the panel containing the expander button</summary>
		private const string KEY_PanelExpander					= "PANEL_EXPANDER";
		/// <summary>the GUID key for the panel containing the footer</summary>
		private const string KEY_PanelFooter					= "PANEL_FOOTER";
		/// <summary>the GUID key for the progress bar</summary>
		private const string KEY_ProgressBar					= "PROGRESS_PROGRESS";
		/// <summary>the GUID key for the PictureBox</summary>
		private const string KEY_PictureImage					= "PICTURE_IMAGE";
		/// <summary>the GUID key format to identify command button controls</summary>
		private const string KEY_CommandButtonFormat			= "COMMAND_BUTTON_{0}";


		#region Constructors

		/// <summary>
		/// Create a WinTaskDialogLayoutEngine object
		/// </summary>
		public WinTaskDialogLayoutEngine()
		{

		}

		#endregion	

		#region Build TaskDialog methods

		/// <summary>
		/// Builds the task dialog.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="frm">The FRM.</param>
		/// <param name="bounds">The bounds.</param>
		/// <returns>the free region between the progress bar and the command links</returns>
		public virtual Rectangle BuildTaskDialog(WinTaskDialogBase dialog, Form frm, Rectangle bounds)
		{
			// check args
			if (dialog == null || frm == null)
				return Rectangle.Empty;

			// tear down any existing dialog
			frm.SuspendLayout();
			// Any controls left by an earlier build are removed first. Without this, Controls.Find
			// would return the stale copies ahead of the new ones, because only the first match is
			// used.
			TearDownTaskDialog(frm);

			// enable properties
			frm.BackColor				= Color.White;
			// The client size spans the bounds measured from the client origin, so a nonzero Left
			// or Top adds a margin only on the top and left.
			frm.ClientSize				= new Size(bounds.Left + bounds.Width, bounds.Top + bounds.Height);
			frm.FormBorderStyle			= FormBorderStyle.FixedDialog;
			frm.KeyPreview				= true;
			// The handler is detached again in TearDownTaskDialog. Each rebuild goes through that
			// teardown first, so the form never ends up with the handler attached twice.
			frm.KeyDown					+= Dialog_KeyDown;
			frm.Padding					= Padding.Empty;
			frm.MaximizeBox				= false;
			frm.MinimizeBox				= false;			
			frm.RightToLeftLayout		= dialog.RightToLeftLayout;
			frm.Text					= dialog.WindowTitle;
			if (dialog.RelativeToWindow)
				frm.StartPosition		= FormStartPosition.CenterParent;
			else
				frm.StartPosition		= FormStartPosition.WindowsDefaultLocation;

			// add back button panel
			Panel pnlBack				= GenerateBackButtonPanel(dialog, bounds.Width);
			pnlBack.Location			= new Point(bounds.Left, bounds.Top);
			pnlBack.TabIndex			= 0;

			// add image
			PictureBox pbImage			= GenerateImagePictureBox(dialog);
			pbImage.Location			= new Point(bounds.Left, pnlBack.Bottom);

			// get maxWidth for labels
			int maxWidth				= bounds.Width - pbImage.Right;

			// add main instruction label
			Label lblMainInstr			= GenerateMainInstructionLabel(dialog, maxWidth);
			lblMainInstr.Location		= new Point(pbImage.Right, pbImage.Top);
			lblMainInstr.TabIndex		= 1;

			// add content label
			Label lblContent			= GenerateContentLabel(dialog, maxWidth);
			lblContent.Location			= new Point(lblMainInstr.Left, lblMainInstr.Bottom);
			lblContent.TabIndex			= 2;

			// add expanded info label
			Label lblExpandedInfo		= GenerateExpandedInformationLabel(dialog, maxWidth);
			lblExpandedInfo.Location	= new Point(lblContent.Left, lblContent.Bottom);
			lblExpandedInfo.TabIndex	= 3;

			// add progress bar
			ProgressBar pbProgress		= new ProgressBar();
			pbProgress.Name				= KEY_ProgressBar;
			if (dialog.ProgressBar == false)
			{
				pbProgress.Size			= Size.Empty;
				pbProgress.Visible		= false;
			}
			else
			{
				pbProgress.Anchor		= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
				pbProgress.Width		= bounds.Width - 2 * dialog.Padding;
			}
			// The progress bar sits below whichever is lower, the image or the point just under
			// the expanded-info top. The expanded-info label starts hidden and its height is added
			// to the form only when the chevron expands it.
			pbProgress.Location			= new Point(bounds.Left + dialog.Padding, Math.Max(pbImage.Bottom, lblExpandedInfo.Top + dialog.Padding));
			pbProgress.TabIndex			= 4;

			// add footer panel
			Panel pnlFooter				= GenerateFooterPanel(dialog, bounds.Width);
			// The footer is pinned to the bottom of bounds and the links panel is stacked directly
			// above it, both measured upward from the bottom edge.
			pnlFooter.Location			= new Point(bounds.Left, bounds.Bottom - pnlFooter.Height);
			pnlFooter.TabIndex			= 7;

			// add command links panel
			Panel pnlLinks				= GenerateCommandLinkPanel(dialog, bounds.Width);
			pnlLinks.Location			= new Point(bounds.Left, pnlFooter.Top - pnlLinks.Height);
			pnlLinks.TabIndex			= 6;

			// add to form
			frm.Controls.Add(pnlBack);
			frm.Controls.Add(pbImage);
			frm.Controls.Add(lblMainInstr);
			frm.Controls.Add(lblContent);
			frm.Controls.Add(lblExpandedInfo);
			frm.Controls.Add(pbProgress);
			frm.Controls.Add(pnlLinks);
			frm.Controls.Add(pnlFooter);

			// hook Chevron click event
			ChevronButton chevButton	= FindControl<ChevronButton>(frm, KEY_ButtonChevron);
			if (chevButton != null)
				chevButton.ExpandedChanged	+= Expanded_Changed;

			// see which button is the default button
			IButtonControl defButton		= SetDefaultButton(frm, dialog.DefaultButtonId);
			frm.AcceptButton			= defButton;

			// see which button is the active control
			if (defButton != null)
			{
				// Only a button that is also a Control can take focus. An IButtonControl that is
				// not a Control still becomes AcceptButton but gets no focus.
				if (defButton is Control)
				{
					Control ctl			= defButton as Control;
					frm.ActiveControl	= ctl;
					// Selection can move off the default button and onto the next tab stop. The
					// Focus call that follows then puts focus back on the default button.
					frm.SelectNextControl(ctl, true, true, true, false);
					ctl.Focus();
				}
			}

			// resume process			
			frm.ResumeLayout();

			// calculate region rectangle
			Rectangle regRect			= Rectangle.Empty;
			// The free region is the gap between the progress bar and the links panel. It is empty
			// when the content already reaches the links, for example links at 180 and progress
			// bottom at 200 give -20 and so Rectangle.Empty.
			int maxHeight				= pnlLinks.Top - pbProgress.Bottom;
			if (maxHeight > 0)
				regRect					= new Rectangle(bounds.Left, pbProgress.Bottom, bounds.Width, maxHeight);

			return regRect;
		}

		/// <summary>
		/// Tear Down an existing Task Dialog generated by this engine.
		/// </summary>
		/// <param name="frm">The frm.</param>
		public virtual void TearDownTaskDialog(Form frm)
		{
			// check args
			if (frm == null)
				return;

			// suspend
			frm.SuspendLayout();

			// cleanup event handlers
			frm.KeyPreview			= false;
			frm.KeyDown				-= Dialog_KeyDown;
			
			// remove & destroy controls
			Control[] matches		= null;

			// remove Back button panel
			matches					= frm.Controls.Find(KEY_PanelBackCommandButton, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					// Controls are removed through their own parent because many live inside
					// nested panels rather than directly on the form. Controls.Find with true
					// searches all descendants.
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove image
			matches					= frm.Controls.Find(KEY_PictureImage, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove main instruction label
			matches					= frm.Controls.Find(KEY_LabelMainInstruction, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove content label
			matches					= frm.Controls.Find(KEY_LabelContent, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove expanded info label
			matches					= frm.Controls.Find(KEY_LabelExpandedInformation, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove footer label
			matches					= frm.Controls.Find(KEY_LabelFooter, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove expanded text label
			matches					= frm.Controls.Find(KEY_LabelExpandedText, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove collapsed text label
			matches					= frm.Controls.Find(KEY_LabelCollapsedText, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove verification text label
			matches					= frm.Controls.Find(KEY_LabelVerification, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove seperator #1
			matches					= frm.Controls.Find(KEY_Seperator1, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove seperator #2
			matches					= frm.Controls.Find(KEY_Seperator2, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove verification checkbox
			matches					= frm.Controls.Find(KEY_CheckVerification, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove chevron button
			matches					= frm.Controls.Find(KEY_ButtonChevron, true);
			ChevronButton chevButton;
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					chevButton		= ctl as ChevronButton;
					if (chevButton != null)
					{
						// The chevron is unhooked before disposal so the static handler keeps no
						// subscription to a disposed control.
						chevButton.ExpandedChanged	-= Expanded_Changed;
					}
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove progress bar
			matches					= frm.Controls.Find(KEY_ProgressBar, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove expander panel
			matches					= frm.Controls.Find(KEY_PanelExpander, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove command buttons panel
			matches					= frm.Controls.Find(KEY_PanelCommandButton, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove command links panel
			matches					= frm.Controls.Find(KEY_PanelCommandLink, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}
			// remove footer panel
			matches					= frm.Controls.Find(KEY_PanelFooter, true);
			if (matches.Length > 0)
			{
				foreach (Control ctl in matches)
				{
					ctl.Parent.Controls.Remove(ctl);
					ctl.Dispose();
				}
			}

			// resume process
			frm.ResumeLayout();
		}

		#endregion

		#region Calculate methods

		/// <summary>
		/// Calculates the required width of the dialog.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <returns>the calculated width of the dialog</returns>
		public virtual int CalculateWidth(WinTaskDialogBase dialog)
		{
			if (dialog == null)
				return 300;

			// get width
			int width						= dialog.Width;
			// A positive dialog.Width is used as given. Otherwise the width comes from the
			// expander panel beside a command-button panel allowed the rest of the working area,
			// with 300 as the minimum.
			if (width <= 0)
			{
				// This label and the form that hosts it take no part in the measurement. Only the
				// two generated panels decide the width.
				Label lblSample				= new Label();
				lblSample.AutoSize			= true;
				lblSample.Text				= null;
				lblSample.Visible			= false;
	
				using (Form frmSample = new Form())
				{
					frmSample.Controls.Add(lblSample);
					lblSample.AutoSize		= true;
					lblSample.Visible		= false;
					lblSample.Text			= null;
					Panel pnlExpander		= GenerateExpanderPanel(dialog);
					// Both panels are built only to read their preferred widths and are disposed
					// right after.
					Panel pnlCommands		= GenerateCommandButtonPanel(dialog, SystemInformation.WorkingArea.Width - pnlExpander.Width);
					width					= pnlExpander.Width + pnlCommands.Width;
					pnlExpander.Dispose();
					pnlCommands.Dispose();
				}
			}

			// fit within min and max widths
			if (width < 300)
				return 300;
			return width;
		}
	
		/// <summary>
		/// Calculates the required height of the dialog.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="width">The width.</param>
		/// <returns>the calculated height of the dialog</returns>
		public virtual int CalculateHeight(WinTaskDialogBase dialog, int width)
		{
			if (dialog == null)
				return 300;

			// add back button panel
			Panel pnlBack				= GenerateBackButtonPanel(dialog, width);
			pnlBack.Location			= Point.Empty;

			// add image
			PictureBox pbImage			= GenerateImagePictureBox(dialog);
			pbImage.Location			= new Point(0, pnlBack.Bottom);

			// get maxWidth for labels
			int maxWidth				= width - pbImage.Right;

			// add main instruction label
			Label lblMainInstr			= GenerateMainInstructionLabel(dialog, maxWidth);
			lblMainInstr.Location		= new Point(pbImage.Right, pbImage.Top);

			// add content label
			Label lblContent			= GenerateContentLabel(dialog, maxWidth);
			lblContent.Location			= new Point(lblMainInstr.Left, lblMainInstr.Bottom);

			// add expanded info label
			Label lblExpandedInfo		= GenerateExpandedInformationLabel(dialog, maxWidth);
			lblExpandedInfo.Location	= new Point(lblContent.Left, lblContent.Bottom);

			// add progress bar
			ProgressBar pbProgress		= new ProgressBar();
			if (dialog.ProgressBar == false)
			{
				pbProgress.Size			= Size.Empty;
				pbProgress.Visible		= false;
			}
			else
			{
				pbProgress.Anchor		= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
				pbProgress.Width		= width - 2 * dialog.Padding;
				// Unlike BuildTaskDialog, the measured progress bar is one Padding taller, which
				// leaves a gap under the bar in the computed height.
				pbProgress.Height		+= dialog.Padding;
			}
			pbProgress.Location			= new Point(dialog.Padding, Math.Max(pbImage.Bottom, lblExpandedInfo.Top + dialog.Padding));

			// add command links panel
			Panel pnlLinks				= GenerateCommandLinkPanel(dialog, width);
			pnlLinks.Location			= new Point(0, pbProgress.Bottom);

			// add footer panel
			Panel pnlFooter				= GenerateFooterPanel(dialog, width);
			pnlFooter.Location			= new Point(0, pnlLinks.Bottom);

			int height					= pnlFooter.Bottom;

			// dispose unused controls
			pnlBack.Dispose();
			pbImage.Dispose();
			lblMainInstr.Dispose();
			lblContent.Dispose();
			lblExpandedInfo.Dispose();
			pbProgress.Dispose();
			pnlLinks.Dispose();
			pnlFooter.Dispose();
		
			return height;
		}
	
		#endregion
		
		#region View Methods

		/// <summary>
		/// Generate the Picture Box object
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <returns>the picture box for the dialog image</returns>
		private PictureBox GenerateImagePictureBox(WinTaskDialogBase dialog)
		{
			PictureBox pictureBox			= new PictureBox();
			pictureBox.Name					= KEY_PictureImage;
			if (dialog.Image == null)
			{
				pictureBox.Size				= Size.Empty;
				pictureBox.Visible			= false;
			}
			else
			{
				pictureBox.SizeMode			= PictureBoxSizeMode.AutoSize;
				pictureBox.Image			= dialog.Image;
				// The right padding is zero, so the labels sit directly against the image while
				// the other three sides get dialog.Padding.
				pictureBox.Padding			= new Padding(dialog.Padding, dialog.Padding, Padding.Empty.Right, dialog.Padding);
				pictureBox.Size				= pictureBox.PreferredSize;
				pictureBox.Visible			= true;
			}
			return pictureBox;
		}

		/// <summary>
		/// Generate the GUI for the Main Instruction
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the label for the main instruction</returns>
		private Label GenerateMainInstructionLabel(WinTaskDialogBase dialog, int maxWidth)
		{
			Padding padding					= new Padding(dialog.Padding, dialog.Padding, dialog.Padding, Padding.Empty.Bottom);
			// A new 12pt font is created for every call and handed to the label.
			Label label						= GenerateLabel(dialog.MainInstruction, new Font(SystemFonts.CaptionFont.FontFamily, 12f, GraphicsUnit.Point), padding, maxWidth);
			label.Name						= KEY_LabelMainInstruction;
			return label;
		}

		/// <summary>
		/// Generate the GUI for the Content
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the label for the content</returns>
		private Label GenerateContentLabel(WinTaskDialogBase dialog, int maxWidth)
		{
			Padding padding					= new Padding(dialog.Padding, dialog.Padding, dialog.Padding, Padding.Empty.Bottom);
			Label label						= GenerateLabel(dialog.Content, SystemFonts.DialogFont, padding, maxWidth);
			label.Name						= KEY_LabelContent;
			return label;
		}

		/// <summary>
		/// Generate the GUI for the Expanded Information
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the label for the expanded information</returns>
		private Label GenerateExpandedInformationLabel(WinTaskDialogBase dialog, int maxWidth)
		{
			Padding padding					= new Padding(dialog.Padding);
			Label label						= GenerateLabel(dialog.ExpandedInformation, SystemFonts.DialogFont, padding, maxWidth);
			label.Name						= KEY_LabelExpandedInformation;
			// The label starts hidden and is shown only by Expanded_Changed, which also grows the
			// form by the label's height.
			label.Visible					= false;
			return label;
		}

		/// <summary>
		/// Generate the GUI for the Footer
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the label for the footer</returns>
		private Label GenerateFooterLabel(WinTaskDialogBase dialog, int maxWidth)
		{
			Padding padding					= new Padding(dialog.Padding);
			Label label						= GenerateLabel(dialog.Footer, SystemFonts.DialogFont, padding, maxWidth);
			label.Anchor					= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			label.Name						= KEY_LabelFooter;
			return label;
		}

		/// <summary>
		/// Generate the GUI for the Command Links
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the command links panel for the dialog</returns>
		private Panel GenerateCommandLinkPanel(WinTaskDialogBase dialog, int maxWidth)
		{
			Panel panel						= new StackPanel();
			panel.Name						= KEY_PanelCommandLink;
			panel.Width						= maxWidth;
			panel.Anchor					= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			panel.AutoScroll				= false;

			// add command links
			int tabIndex					= 0;
			CommandLinkButton linkButton;
			foreach (CommandButton b in dialog.Buttons)
			{
				// skip non-command links
				if ((b is CommandLink) == false)
					continue;

				linkButton					= new CommandLinkButton(b as CommandLink);
				linkButton.Name				= string.Format(KEY_CommandButtonFormat, b.Id);
				linkButton.CausesValidation	= b.CausesValidation;
				linkButton.Margin			= Padding.Empty;
				linkButton.Tag				= "COMMAND_ID=" + b.Id;
				linkButton.TabIndex			= tabIndex++;
				panel.Controls.Add(linkButton);
			}

			// Update panel size
			if (panel.Controls.Count > 0)
			{
				// With AutoSize set, the panel's preferred size follows the stacked links plus
				// padding. The width is set to maxWidth before measuring.
				panel.AutoSize				= true;
				panel.AutoSizeMode			= AutoSizeMode.GrowAndShrink;
				panel.Width					= maxWidth;
				panel.Padding				= new Padding(dialog.Padding);
				panel.Size					= panel.PreferredSize;
				panel.Visible				= true;
			}
			else
			{
				panel.AutoSize				= false;
				// An empty panel keeps its width but gets zero height, so the stacking above and
				// below it collapses.
				panel.Size					= new Size(maxWidth, Padding.Empty.Vertical);
				panel.Visible				= false;
			}

			return panel;
		}

		/// <summary>
		/// Generate the GUI for the Footer
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the footer panel</returns>
		private Panel GenerateFooterPanel(WinTaskDialogBase dialog, int maxWidth)
		{
			// create footer panel
			Panel panel						= new Panel();
			panel.CausesValidation			= false;
			panel.Name						= KEY_PanelFooter;
			panel.Anchor					= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			panel.AutoScroll				= false;
			panel.AutoSize					= false;
			panel.BackColor					= SystemColors.Control;
			panel.Padding					= Padding.Empty;

			// get controls
			Label lblHeader					= new Label();
			lblHeader.Name					= KEY_Seperator1;
			lblHeader.Anchor				= AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			lblHeader.BackColor				= SystemColors.ControlDark;
			lblHeader.Size					= new Size(maxWidth, 1);
			lblHeader.TabIndex				= 0;

			// The variable names are swapped relative to what they hold. pnlCmdList holds the
			// expander panel on the left, and pnlExpander holds the command buttons on the right.
			Panel pnlCmdList				= GenerateExpanderPanel(dialog);
			pnlCmdList.TabIndex				= 1;

			// The command-button panel may only take the width left after the expander, so the two
			// fit side by side on one row.
			Panel pnlExpander				= GenerateCommandButtonPanel(dialog, maxWidth - pnlCmdList.Width);
			pnlExpander.TabIndex			= 2;

			Label lblLine					= new Label();
			lblLine.Name					= KEY_Seperator2;
			lblLine.Anchor					= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			lblLine.BackColor				= SystemColors.ControlLightLight;
			lblLine.BorderStyle				= BorderStyle.Fixed3D;
			lblLine.Size					= new Size(maxWidth, 2);
			lblLine.TabIndex				= 3;

			Label lblFooter					= GenerateFooterLabel(dialog, maxWidth);
			lblFooter.TabIndex				= 4;

			// define row heights
			int maxControlHeight			= Math.Max(pnlCmdList.Height, pnlExpander.Height);
			int footerHeight				= maxControlHeight;
			if (string.IsNullOrEmpty(dialog.Footer) == false)
				footerHeight				+= lblFooter.Height + lblLine.Height;

			// update to better size
			panel.Size						= new Size(maxWidth, footerHeight);
			// panel should have something in it
			if (footerHeight > 0)
			{
				// update footer height to include seperator
				footerHeight				+= lblHeader.Height;
				panel.Size					= new Size(maxWidth, footerHeight);

				// position controls
				lblHeader.Location			= Point.Empty;
				pnlCmdList.Location			= new Point(0, lblHeader.Bottom + (maxControlHeight - pnlCmdList.Height) / 2);
				pnlExpander.Location		= new Point(panel.Width - pnlExpander.Width, lblHeader.Bottom + (maxControlHeight - pnlExpander.Height) / 2);
				// The footer label is anchored to the bottom edge and the separator line sits
				// directly above it.
				lblFooter.Location			= new Point(dialog.Padding, panel.Height - lblFooter.Height);
				lblLine.Location			= new Point(0, lblFooter.Top - lblLine.Height);

				// add controls to panel
				panel.Controls.Add(lblHeader);
				panel.Controls.Add(pnlCmdList);
				panel.Controls.Add(pnlExpander);
				// only add footer and line if needed
				if (string.IsNullOrEmpty(dialog.Footer) == false)
				{
					panel.Controls.Add(lblLine);
					panel.Controls.Add(lblFooter);
				}
				// else dispose of it
				else
				{
					lblLine.Dispose();
					lblFooter.Dispose();
				}

				panel.Visible				= true;
			}

			// else dispose panel
			else
			{
				panel.Visible				= false;
				lblHeader.Dispose();
				pnlCmdList.Dispose();
				pnlExpander.Dispose();
				lblLine.Dispose();
				lblFooter.Dispose();
			}

			return panel;
		}

		/// <summary>
		/// Generates the expander panel.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <returns></returns>
		private Panel GenerateExpanderPanel(WinTaskDialogBase dialog)
		{
			// create panel
			Panel panel							= new Panel();
			panel.Name							= KEY_PanelExpander;

			// check if no controls to add
			if (string.IsNullOrEmpty(dialog.ExpandedInformation) && string.IsNullOrEmpty(dialog.Verification))
			{
				panel.AutoSize					= false;
				// The hidden empty expander still reports a width of five paddings. Callers
				// subtract its width from the space available for command buttons, so that width
				// is always reserved.
				panel.Size						= new Size(5 * dialog.Padding, 0);	// just a arbitrary vertical seperator
				panel.Visible					= false;
			}

			// else there are controls to add
			else
			{
				panel.AutoSize					= true;
				panel.AutoSizeMode				= AutoSizeMode.GrowAndShrink;
				panel.Visible					= true;

				// chevron button
				ChevronButton chevButton		= new ChevronButton();
				chevButton.Name					= KEY_ButtonChevron;
				chevButton.CausesValidation		= false;
				chevButton.Size					= Size.Empty;
				chevButton.TabIndex				= 0;

				// get maxWidth
				int maxWidth					= 300;
				maxWidth						-= 2 * dialog.Padding;
				maxWidth						-= chevButton.Width;
				maxWidth						-= MinButtonWidth;

				// expanded text label (when chevron button is expanded)
				Padding padding					= new Padding(dialog.Padding);
				Label lblExpanded				= GenerateLabel(dialog.ExpandedText, SystemFonts.DialogFont, padding, maxWidth);
				lblExpanded.Name				= KEY_LabelExpandedText;
				lblExpanded.TabIndex			= 1;

				// collapsed text label (when chevron button is collapsed)
				Label lblCollapsed				= GenerateLabel(dialog.CollapsedText, SystemFonts.DialogFont, padding, maxWidth);	// uses same padding
				lblCollapsed.Name				= KEY_LabelCollapsedText;
				lblCollapsed.TabIndex			= 1;

				// verification label
				padding							= new Padding(dialog.Padding, Padding.Empty.Top, dialog.Padding, Padding.Empty.Bottom);
				Label lblVerif					= GenerateLabel(dialog.Verification, SystemFonts.DialogFont, padding, maxWidth);
				lblVerif.Name					= KEY_LabelVerification;
				lblVerif.TabIndex				= 3;

				// verification check box
				CheckBox chkVerify				= new CheckBox();
				chkVerify.Name					= KEY_CheckVerification;
				chkVerify.AutoSize				= false;
				chkVerify.CausesValidation		= false;
				chkVerify.CheckAlign			= ContentAlignment.MiddleCenter;
				chkVerify.Size					= chevButton.Size;
				chkVerify.TabIndex				= 2;
				chkVerify.Text					= null;
				// The checkbox is shown only if the verification label measured wider than zero,
				// which follows whether its text was empty.
				chkVerify.Visible				= lblVerif.Width > 0;

				// update locations
				int left						= dialog.Padding + chevButton.Width;
				int height						= Math.Max(lblExpanded.Height, lblCollapsed.Height);
				if (string.IsNullOrEmpty(dialog.ExpandedInformation))
					height						= dialog.Padding;
				lblExpanded.Location			= new Point(left, (height - lblExpanded.Height) / 2);
				lblCollapsed.Location			= new Point(left, (height - lblCollapsed.Height) / 2);
				chevButton.Location				= new Point(dialog.Padding, (height - chevButton.Height) / 2);
				lblVerif.Location				= new Point(left, height);
				chkVerify.Location				= new Point(dialog.Padding, height + (lblVerif.Height - chkVerify.Height) / 2);

				// update checked
				chkVerify.Checked				= dialog.Checked;

				// add controls to panel
				if (string.IsNullOrEmpty(dialog.ExpandedInformation) == false)
				{
					panel.Controls.Add(lblExpanded);
					panel.Controls.Add(lblCollapsed);
					panel.Controls.Add(chevButton);
				}
				// else dispose of extra controls
				else
				{
					lblExpanded.Dispose();
					lblCollapsed.Dispose();
					chevButton.Dispose();
				}
				if (string.IsNullOrEmpty(dialog.Verification) == false)
				{
					panel.Controls.Add(lblVerif);
					panel.Controls.Add(chkVerify);
				}
				// else dispose of extra controls
				else
				{
					lblVerif.Dispose();
					chkVerify.Dispose();
				}

				// These Visible flags are also set on labels that were disposed just above when
				// there is no expanded information.
				lblCollapsed.Visible			= true;
				lblExpanded.Visible				= false;
			}

			panel.Size							= panel.PreferredSize;

			return panel;
		}

		/// <summary>
		/// Generates the command button panel.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns></returns>
		private Panel GenerateCommandButtonPanel(WinTaskDialogBase dialog, int maxWidth)
		{
			// build list of command buttons
			CommandButton[] buttons						= dialog.Buttons;
			
			// if no buttons were specified
			if (buttons.Length == 0)
				buttons									= new CommandButton[] { CommandButton.OK };

			// analyse the type of buttons being displayed
			bool areAllStandardButtons					= true;
			bool areAllCommandButtons					= true;
			foreach (CommandButton b in buttons)
			{
				if (CommandButton.IsStandardCommandButton(b) == false)
				{
					// The loop stops early once both flags are false, since neither can become
					// true again.
					areAllStandardButtons				= false;
					if (areAllCommandButtons == false)
						break;
				}

				if ((b is CommandLink) == false)
				{
					areAllCommandButtons				= false;
					if (areAllStandardButtons == false)
						break;
				}
			}

			// is standard buttons, so sort them
			if (areAllStandardButtons == true)
				CommandButton.ApplyStandardSort(ref buttons);

			// if only command links, make sure a cancel button is present if allowed
			else if (areAllCommandButtons == true && dialog.AllowCancel == true)
			{
				CommandButton[] temp					= new CommandButton[buttons.Length + 1];
				buttons.CopyTo(temp, 0);
				temp[temp.Length - 1]					= CommandButton.Cancel;
				buttons									= temp;
			}

			// add command buttons panel
			FlowLayoutPanel panel						= new FlowLayoutPanel();
			panel.CausesValidation						= false;
			panel.Name									= KEY_PanelCommandButton;
			panel.AutoScroll							= false;
			panel.AutoSize								= true;
			// A maximum height of 0 means no height limit. Only the width is capped, so the
			// buttons wrap to new rows when they don't fit.
			panel.MaximumSize							= new Size(maxWidth, 0);
			panel.Padding								= new Padding(dialog.Padding, dialog.Padding / 2, dialog.Padding, dialog.Padding / 2);

			// add command buttons
			Button button;
			int tabIndex								= 0;
			foreach (CommandButton b in buttons)
			{
				// skip back buttons and command links
				if (b == CommandButton.Back || b is CommandLink)
					continue;

				button									= new Button();
				button.Name								= string.Format(KEY_CommandButtonFormat, b.Id);
				button.AutoSize							= true;
				button.CausesValidation					= b.CausesValidation;
				button.TabIndex							= tabIndex++;
				button.Text								= b.Command;
				button.Tag								= "COMMAND_ID=" + b.Id;
				panel.Controls.Add(button);
				// A button wider than the space left is shrunk to fit, so one long caption cannot
				// push the panel past maxWidth.
				if (button.Width > maxWidth - button.Margin.Horizontal)
				{
					button.AutoSize						= false;
					button.Width						= maxWidth - button.Margin.Horizontal;
				}
			}

			// Update panel size
			if (panel.Controls.Count > 0)
			{
				panel.AutoSize							= true;
				panel.AutoSizeMode						= AutoSizeMode.GrowAndShrink;
				// The padding set at creation, with half-height top and bottom, is replaced here
				// by a full padding on every side before the panel is measured.
				panel.Width								= maxWidth;
				panel.Padding							= new Padding(dialog.Padding);
				panel.Size								= panel.PreferredSize;
				panel.Visible							= true;
			}
			else
			{
				panel.AutoSize							= false;
				panel.Size								= new Size(maxWidth, Padding.Empty.Vertical);
				panel.Visible							= false;
			}

			return panel;
		}

		/// <summary>
		/// Generates the back button panel.
		/// </summary>
		/// <param name="dialog">The dialog.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns></returns>
		private Panel GenerateBackButtonPanel(WinTaskDialogBase dialog, int maxWidth)
		{
			// do we want back button
			bool isBackEnabled							= false;
			// Back is drawn only as the arrow in the top panel and is skipped by the
			// command-button panel.
			foreach (CommandButton b in dialog.Buttons)
			{
				if (b == CommandButton.Back)
					isBackEnabled						= true;
			}

			// create panel
			Panel panel									= new Panel();
			panel.Name									= KEY_PanelBackCommandButton;
			panel.Anchor								= AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			panel.AutoScroll							= false;
			panel.AutoSize								= false;
			panel.BackColor								= SystemColors.Control;

			// add controls
			if (isBackEnabled == true)
			{
				ImageButton button						= new ImageButton();
				button.Name								= string.Format(KEY_CommandButtonFormat, CommandButton.Back.Id);
				button.CausesValidation					= false;
				button.NormalImage						= Resources.ArrowBack_Normal;
				button.HotImage							= Resources.ArrowBack_Hot;
				button.PressedImage						= Resources.ArrowBack_Pressed;
				button.DisabledImage					= Resources.ArrowBack_Disabled;
				button.BackColor						= Color.Transparent;
				button.Size								= new Size(button.NormalImage.Width, button.NormalImage.Height);
				button.TabIndex							= 0;
				button.Tag								= "COMMAND_ID=" + CommandButton.Back.Id;
				button.Visible							= true;

				Label lblSep							= new Label();
				lblSep.Name								= KEY_Seperator3;
				lblSep.Anchor							= AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
				lblSep.BackColor						= SystemColors.ControlDark;
				lblSep.Size								= new Size(maxWidth, 1);
				lblSep.TabIndex							= 1;

				panel.Controls.Add(lblSep);
				panel.Controls.Add(button);
				// The panel height is the button, its margins and the 1-pixel separator. The
				// separator is then placed on the bottom edge.
				panel.Size								= new Size(maxWidth, button.Height + button.Margin.Vertical + lblSep.Height);
				panel.Visible							= true;
				
				button.Location							= new Point(button.Margin.Left, button.Margin.Top);
				lblSep.Location							= new Point(0, panel.Height - lblSep.Height);
			}
			// else invalidate panel
			else
			{
				panel.Size								= new Size(maxWidth, Padding.Empty.Vertical);
				panel.Visible							= false;
			}

			return panel;
		}

		/// <summary>
		/// Generate the label given the parameters
		/// </summary>
		/// <param name="text">The text.</param>
		/// <param name="font">The font.</param>
		/// <param name="padding">The padding.</param>
		/// <param name="maxWidth">The max width.</param>
		/// <returns>the label based upon the given parameters</returns>
		private Label GenerateLabel(string text, Font font, Padding padding, int maxWidth)
		{
			Label label					= new Label();
			label.AutoSize				= true;
			label.Padding				= padding;
			label.Text					= text;
			label.IsAccessible			= true;
			// An empty or null text gives a hidden, unsized label. Callers test Width or the
			// string itself to decide whether to add it.
			if (string.IsNullOrEmpty(text))
			{
				label.Visible			= false;
			}
			else
			{
				label.Font				= font;
				// A maximum height of 0 leaves the height free, so long text wraps within maxWidth
				// and the label grows downward.
				label.MaximumSize		= new Size(maxWidth, 0);
				label.Size				= label.PreferredSize;
				label.TextAlign			= ContentAlignment.MiddleLeft;
				label.Visible			= true;
			}
			return label;
		}

		#endregion

		#region Control Actions

		/// <summary>
		/// Hook the Button Click event handler to all command buttons generated by this engine.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <param name="handler">The click event handler.</param>
		public static void HookButtonClickHandler(Form frm, EventHandler handler)
		{
			HookControlButtonClick(frm, handler);
		}

		/// <summary>
		/// Recursive method to hook all buttons in GUI
		/// </summary>
		/// <param name="ctl">The CTL.</param>
		/// <param name="handler">The click event handler.</param>
		private static void HookControlButtonClick(Control ctl, EventHandler handler)
		{
			string id;
			// Only button controls whose Tag carries a command id are hooked, so the chevron and
			// the checkbox never raise the command handler. Calling this twice attaches the
			// handler twice.
			if (ctl is IButtonControl && (ctl.Name != KEY_ButtonChevron) && TryGetCommandId(ctl, out id))
			{
				ctl.Click		+= handler;
			}

			foreach (Control ctl1 in ctl.Controls)
			{
				HookControlButtonClick(ctl1, handler);
			}
		}
		/// <summary>
		/// Determines whether the specified FRM is verified.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <returns>
		///   <c>true</c> if the specified FRM is verified; otherwise, <c>false</c>.
		/// </returns>
		public static bool IsVerified(Form frm)
		{
			if (frm == null)
				return false;
			CheckBox chk					= FindControl<CheckBox>(frm, KEY_CheckVerification);
			if (chk != null)
			{
				bool chkd					= false;
				// Off the UI thread the checkbox is read through a synchronous Invoke, so the
				// returned value is current.
				if (chk.InvokeRequired == true)
				{
					MethodInvoker invoker	= delegate() { chkd = chk.Checked; };
					chk.Invoke(invoker);
				}
				else
					chkd					= chk.Checked;
				
				return chkd;
			}
			return false;
		}
		/// <summary>
		/// Sets the progress.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <param name="value">The value.</param>
		public static void SetProgress(Form frm, int value)
		{
			if (frm == null)
				return;

			ProgressBar progress			= FindControl<ProgressBar>(frm, KEY_ProgressBar);
			if (progress != null)
			{
				// if called from a different thread, build delegate
				if (progress.InvokeRequired == true)
				{
					MethodInvoker invoker	= delegate() { progress.Value = value; };
					// Progress and enabled-state updates use BeginInvoke and return before the UI
					// thread applies them. Setting Value outside the bar's Minimum to Maximum
					// range throws on that thread.
					progress.BeginInvoke(invoker);
				}
				// else use it directly
				else
				{
					progress.Value			= value;
				}
			}
		}

		/// <summary>
		/// Sets the enabled state of a command button.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <param name="id">The id.</param>
		/// <param name="enabled">if set to <c>true</c> [enabled].</param>
		public static void SetButtonEnabled(Form frm, string id, bool enabled)
		{
			if (frm == null)
				return;

			string key						= string.Format(KEY_CommandButtonFormat, id);
			Control ctl						= FindControl<Control>(frm, key);
			if (ctl != null)
			{
				// if called from a different thread, build delegate
				if (ctl.InvokeRequired == true)
				{
					MethodInvoker invoker	= delegate() { ctl.Enabled = enabled; };
					ctl.BeginInvoke(invoker);
				}
				// else use it directly
				else
				{
					ctl.Enabled				= enabled;
				}
			}
		}

		/// <summary>
		/// Performs the click.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <param name="id">The id.</param>
		public static void PerformButtonClick(Form frm, string id)
		{
			if (frm == null)
				return;
			string key							= string.Format(KEY_CommandButtonFormat, id);
			IButtonControl ctl					= FindControl<Control>(frm, key) as IButtonControl;
			if (ctl != null)
			{
				// if called from a different thread, build delegate
				if ((ctl as Control).InvokeRequired == true)
				{
					// The click is posted asynchronously from a worker thread, so the handler runs
					// later on the UI thread.
					MethodInvoker invoker		= delegate() { ctl.PerformClick(); };
					(ctl as Control).BeginInvoke(invoker);
				}
				// else use it directly
				else
				{
					ctl.PerformClick();
				}
			}
		}

		/// <summary>
		/// Finds the command button.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <param name="id">The id.</param>
		/// <returns></returns>
		public static IButtonControl FindCommandButton(Form frm, string id)
		{
			string key								= string.Format(KEY_CommandButtonFormat, id);
			return FindControl<Control>(frm, key) as IButtonControl;			
		}

		/// <summary>
		/// Tries the get command id.
		/// </summary>
		/// <param name="ctl">The CTL.</param>
		/// <param name="id">The id.</param>
		/// <returns></returns>
		public static bool TryGetCommandId(Control ctl, out string id)
		{
			id										= null;
			if (ctl == null)
				return false;
			if (ctl.Tag == null)
				return false;
			try
			{
				if (ctl.Tag is string)
				{
					string tag						= ctl.Tag.ToString();
					// The prefix must match the Tag format written when the buttons are generated.
					// The id is everything after it and may be empty.
					if (tag.StartsWith("COMMAND_ID=", StringComparison.InvariantCulture) == true)
					{
						id							= tag.Substring("COMMAND_ID=".Length, tag.Length - "COMMAND_ID=".Length);
						return true;
					}
				}
			}
			catch (Exception) { }
			return false;
		}

		
		#endregion

		#region Event handlers

		/// <summary>
		/// Chevron opened or closed
		/// </summary>
		/// <param name="sender">The sender.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private static void Expanded_Changed(object sender, EventArgs e)
		{
			ChevronButton chevButton			= sender as ChevronButton;
			if (chevButton != null)
			{
				// The form grows or shrinks by the expanded-info label's height so the revealed
				// text has room without a new layout pass.
				Form frm						= chevButton.FindForm();
				if (frm != null)
				{
					Label label					= FindControl<Label>(frm, KEY_LabelExpandedInformation);
					Label lblExpanded			= FindControl<Label>(frm, KEY_LabelExpandedText);
					Label lblCollapsed			= FindControl<Label>(frm, KEY_LabelCollapsedText);
					if (label != null)
					{
						bool expanded			= chevButton.Expanded;
						if (expanded == true)
							frm.Height			+= label.Height;
						else
							frm.Height			-= label.Height;
						label.Visible			= expanded;
						if (lblExpanded != null)
							lblExpanded.Visible	= expanded;
						if (lblCollapsed != null)
							lblCollapsed.Visible= !expanded;
					}
				}
			}
		}

		/// <summary>
		/// Task Dialog keypress event handler
		/// </summary>
		/// <param name="sender">The sender.</param>
		/// <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
		private static void Dialog_KeyDown(object sender, KeyEventArgs e)
		{
			Form frm							= sender as Form;
			if (frm == null)
				return;

			// Handle ESC key
			if (e.KeyCode == Keys.Escape)
			{
				// Escape clicks Close first, then Cancel, so a dialog that has both sees two
				// clicks. A missing button makes PerformButtonClick do nothing, so a dialog with
				// neither ignores Escape.
				PerformButtonClick(frm, CommandButton.Close.Id);
				PerformButtonClick(frm, CommandButton.Cancel.Id);
				return;
			}

			// Handle accessor keyboard shortcuts
			if (e.Alt == true && (e.KeyData & e.KeyCode) != Keys.Menu)
			{
				IDictionary<Keys, IButtonControl> buttons	= FindAccessorButtons(frm);

				// if the alt key was pressed with the accessor key and it exists in the list, execute it
				if (buttons.ContainsKey(e.KeyCode) == true)
				{
					e.Handled							= true;
					// Handled is set before the click so the keystroke is not processed further
					// even if the click closes the form.
					buttons[e.KeyCode].PerformClick();
				}
			}
		}
		
		#endregion

		#region Utility Methods

		/// <summary>
		/// Sets default buttons. If key does not exist, assign default key to first button found.
		/// </summary>
		/// <param name="frm"></param>
		/// <param name="defaultId"></param>
		private static IButtonControl SetDefaultButton(Form frm, string defaultId)
		{
			// With no default id given, Cancel becomes the preferred default. If no Cancel button
			// exists, the first button found takes over below.
			if (string.IsNullOrEmpty(defaultId))
				defaultId						= CommandButton.Cancel.Id;

			// generate the list of buttons
			IButtonControl defButton			= null;
			IList<IButtonControl> buttonList	= FindButtons(frm);

			// if there were no buttons in the frm, just return
			if (buttonList.Count == 0)
				return null;

			// special case: only 1 button, use it as default regardless of command
			if (buttonList.Count == 1)
			{
				// A lone button becomes the default whatever its command id, so Enter always
				// activates it.
				buttonList[0].NotifyDefault(true);
				defButton						= buttonList[0];
			}

			// else search for expected default button
			else
			{
				// set default button for form, check each button to
				string tag;
				bool isDefault;
				foreach (IButtonControl button in buttonList)
				{
					TryGetCommandId(button as Control, out tag);
					// Ids are compared with ordinal string equality, and buttons without a
					// parsable Tag are never the default.
					isDefault					= (string.IsNullOrEmpty(tag) == false && defaultId == tag);
					button.NotifyDefault(isDefault);
					if (isDefault == true)
						defButton				= button;
				}
			}

			// if no default button was found, assign first button as default
			if (defButton == null)
			{
				// This fallback relies on buttonList being non-empty, which the early return above
				// guarantees.
				buttonList[0].NotifyDefault(true);
				defButton						= buttonList[0];
			}

			return defButton;
		}
		
		/// <summary>
		/// Find all buttons with accessor keys
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <returns>
		/// A dictionary mapping of buttons to accessor keys 
		/// </returns>
		private static IDictionary<Keys, IButtonControl> FindAccessorButtons(Form frm)
		{
			Dictionary<Keys, IButtonControl> dictionary	= new Dictionary<Keys, IButtonControl>();

			// find buttons in list
			List<IButtonControl> buttons				= new List<IButtonControl>();
			FindButtons(frm, ref buttons);
			
			// parse each button to see if it has an accessor key
			Control ctl;
			Keys keyChar;
			foreach (IButtonControl b in buttons)
			{
				ctl										= b as Control;
				if (ctl != null)
				{
					keyChar								= GetAccessorKey(ctl.Text);
					if (keyChar != Keys.None)
					{
						// When two buttons share a mnemonic, the one found later in the control
						// tree replaces the earlier one, so Alt plus that key clicks the later
						// button.
						if (dictionary.ContainsKey(keyChar) == true)
						{
							dictionary[keyChar]			= b;
						}
						else
						{
							dictionary.Add(keyChar, b);
						}
					}
				}
			}

			// parse chevron button to see if it has an accessor key
			ChevronButton chevButton					= FindControl<ChevronButton>(frm, KEY_ButtonChevron);
			// The chevron is mapped from the text of whichever label matches its current state, so
			// its shortcut follows the visible caption.
			if (chevButton != null)
			{
				Label label								= null;
				if (chevButton.Expanded == true)
					label								= FindControl<Label>(frm, KEY_LabelExpandedText);
				else
					label								= FindControl<Label>(frm, KEY_LabelCollapsedText);
				if (label != null)
				{
					keyChar								= GetAccessorKey(label.Text);
					if (keyChar != Keys.None)
					{
						if (dictionary.ContainsKey(keyChar) == true)
						{
							dictionary[keyChar]			= chevButton;
						}
						else
						{
							dictionary.Add(keyChar, chevButton);
						}
					}
				}
			}

			return dictionary;
		}
		
		/// <summary>
		/// Finds the buttons.
		/// </summary>
		/// <param name="frm">The FRM.</param>
		/// <returns>list of button controls in form</returns>
		private static IList<IButtonControl> FindButtons(Form frm)
		{
			List<IButtonControl> buttons				= new List<IButtonControl>();
			FindButtons(frm, ref buttons);
			return buttons;
		}


		/// <summary>
		/// Recursive method to find buttons in control
		/// </summary>
		/// <param name="ctl">The CTL.</param>
		/// <param name="buttons">The buttons.</param>
		private static void FindButtons(Control ctl, ref List<IButtonControl> buttons)
		{
			// The search stops at a button and does not look inside its children. The chevron is
			// left out, so it never becomes the default or a shortcut target through this list.
			if (ctl is IButtonControl)
			{
				// skip chevron button since it is not handled correctly in task dialogs
				if (ctl.Name != KEY_ButtonChevron)
					buttons.Add(ctl as IButtonControl);
			}
			else
			{
				foreach (Control ctl1 in ctl.Controls)
				{
					FindButtons(ctl1, ref buttons);
				}
			}
		}

		/// <summary>
		/// Gets the access key.
		/// </summary>
		/// <param name="text">The text.</param>
		/// <returns></returns>
		private static Keys GetAccessorKey(string text)
		{
			Keys key						= Keys.None;
			if (string.IsNullOrEmpty(text) == false)
			{
				int accessorIndex			= text.IndexOf('&');
				if (accessorIndex >= 0 && accessorIndex < text.Length - 1)
				{
					char chr				= text.ToUpperInvariant()[accessorIndex + 1];
					// The upper-cased character is cast straight to Keys, which matches the
					// virtual-key codes only for A-Z and 0-9. For example "Save &all" gives 'A',
					// which becomes Keys.A. Only the first '&' is read, so a trailing '&' yields
					// Keys.None and "&&" picks the second '&'.
					key						= (Keys) chr;
				}
			}
			return key;
		}

		/// <summary>
		/// Finds the control.
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="frm">The FRM.</param>
		/// <param name="key">The key.</param>
		/// <returns></returns>
		private static T FindControl<T>(Form frm, string key) where T : Control
		{
			if (frm == null)
				return default(T);
			if (string.IsNullOrEmpty(key))
				return default(T);

			if (frm.InvokeRequired == true)
			{
				T ctl						= null;
				// Off the UI thread the lookup is marshalled synchronously with Invoke and
				// re-enters this method on the form's thread, so the caller blocks until the
				// search finishes. Only the first match is returned, so generated names must stay
				// unique within the form.
				frm.Invoke(new MethodInvoker(() => { ctl = FindControl<T>(frm, key); }));
				return ctl;
			}
			Control[] found					= frm.Controls.Find(key, true);
			if (found.Length > 0)
			{
				Control ctl					= found[0];
				return ctl as T;
			}

			return default(T);
		}
		#endregion
	}
}
