using System;
using System.Windows.Forms;

namespace SolveVex
{
	/// <summary>
	/// Text box that follows the app-wide settings in Game: it shows its soft keyboard when entered
	/// (Auto PID), puts in capitals (Auto Caps) and clicks on each key (Key Clicks).
	/// </summary>
	public class TextBoxPlus : TextBox
	{
		public Microsoft.WindowsCE.Forms.InputPanel InputPanel;
		/// <summary>Capital for the first letter of the text.</summary>
		public bool ICaps;
		/// <summary>Capital for the first letter of every word.</summary>
		public bool FullAutoCaps;
		/// <summary>Only a number can be typed.</summary>
		public bool NumOnly;

		/// <summary>A locked box is display only.</summary>
		public bool Locked
		{
			get { return ReadOnly; }
			set { ReadOnly = value; }
		}

		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter(e);
			if (Game.AutoPid == 1 && InputPanel != null && !Locked)
			{
				InputPanel.Enabled = true;
			}
		}

		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			if (Game.AutoPid == 1 && InputPanel != null)
			{
				InputPanel.Enabled = false;
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (Game.KeyClick == 1 && !Locked)
			{
				Game.keyclicksound.Play();
			}
			char c = e.KeyChar;
			int pos = SelectionStart;
			if (NumOnly && !char.IsControl(c) && !char.IsDigit(c) && !(c == '.' && Text.IndexOf('.') < 0))
			{
				e.Handled = true;
			}
			else if (Game.AutoCap == 1 && char.IsLower(c)
				&& ((ICaps || FullAutoCaps) && pos == 0 || FullAutoCaps && pos > 0 && Text[pos - 1] == ' '))
			{
				e.Handled = true;
				SelectedText = char.ToUpper(c).ToString();
			}
			base.OnKeyPress(e);
		}
	}
}
