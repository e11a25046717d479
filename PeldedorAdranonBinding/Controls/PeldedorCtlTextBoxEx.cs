using System.Windows.Forms;

namespace Peldedor.Nivina.Controls
{
	/// <summary>
	/// A TextBox that, with OnlyNumbers set, takes only digits (and editing keys) from the keyboard.
	/// </summary>
	public class PeldedorCtlTextBoxEx : TextBox
	{
		private bool _onlyNumbers;

		public bool OnlyNumbers
		{
			get { return _onlyNumbers; }
			set { _onlyNumbers = value; }
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (_onlyNumbers && !char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar))
				e.Handled = true;
			base.OnKeyPress(e);
		}
	}
}
