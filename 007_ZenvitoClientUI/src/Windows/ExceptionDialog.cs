/*
 * Task dialog that shows an exception's full ToString text, stack trace included, as a flow
 * document in the system status font.
 */
namespace Zenvito.Client.UI.Windows
{
	using System.Windows.Documents;

	public partial class ExceptionDialog : TaskDialog
	{
		public ExceptionDialog(System.Exception e)
		{
			InitializeComponent();

			FlowDocument d = new FlowDocument(new Paragraph(new Run(e.ToString())));
			d.FontFamily = System.Windows.SystemFonts.StatusFontFamily;
			d.FontSize = System.Windows.SystemFonts.StatusFontSize;

			this.ExceptionContent.Document = d;
		}
	}
}
