using System;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.games.tictactoe
{
	/// <summary>
	/// Tic-tac-toe for two players at one keyboard, opened by frmMain on Ctrl+Shift+G. X begins;
	/// three equal marks in a row, a column or a diagonal win, a full board without that is a draw.
	/// </summary>
	public class frmTicTacToe : System.Windows.Forms.Form
	{
		// The eight lines of three cells that win, cells numbered 0-8 row by row.
		private static readonly int[][] private_Lines = new int[][]
		{
			new int[] { 0, 1, 2 }, new int[] { 3, 4, 5 }, new int[] { 6, 7, 8 },
			new int[] { 0, 3, 6 }, new int[] { 1, 4, 7 }, new int[] { 2, 5, 8 },
			new int[] { 0, 4, 8 }, new int[] { 2, 4, 6 }
		};

		private Button[] button_Cells = new Button[9];
		private Button button_NewGame;
		private Label label_Status;
		private string private_Player = "X";
		private bool private_IsOver = false;

		public frmTicTacToe()
		{
			InitializeComponent();
			NewGame();
		}

		private void NewGame()
		{
			foreach (Button _Button in button_Cells)
			{
				_Button.Text = "";
			}
			private_Player = "X";
			private_IsOver = false;
			label_Status.Text = private_Player + " to move";
		}

		/// <summary>
		/// The mark of the player owning a full line, "" when nobody does.
		/// </summary>
		private string GetWinner()
		{
			foreach (int[] _Line in private_Lines)
			{
				string _Mark = button_Cells[_Line[0]].Text;
				if (_Mark != "" && _Mark == button_Cells[_Line[1]].Text && _Mark == button_Cells[_Line[2]].Text)
				{
					return _Mark;
				}
			}
			return "";
		}

		private void button_Cell_Click(object sender, EventArgs e)
		{
			Button _Button = (Button)sender;

			// A taken cell or a finished game ignores the click.
			if (private_IsOver || _Button.Text != "")
			{
				return;
			}

			_Button.Text = private_Player;

			string _Winner = GetWinner();
			if (_Winner != "")
			{
				private_IsOver = true;
				label_Status.Text = _Winner + " wins";
			}
			else if (Array.TrueForAll(button_Cells, delegate (Button _Cell) { return _Cell.Text != ""; }))
			{
				private_IsOver = true;
				label_Status.Text = "Draw";
			}
			else
			{
				private_Player = private_Player == "X" ? "O" : "X";
				label_Status.Text = private_Player + " to move";
			}
		}

		private void button_NewGame_Click(object sender, EventArgs e)
		{
			NewGame();
		}

		private void InitializeComponent()
		{
			this.button_NewGame = new System.Windows.Forms.Button();
			this.label_Status = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// button_Cells
			// 
			for (int i = 0; i < 9; i++)
			{
				this.button_Cells[i] = new System.Windows.Forms.Button();
				this.button_Cells[i].Font = new System.Drawing.Font("Microsoft Sans Serif", 24F, System.Drawing.FontStyle.Bold);
				this.button_Cells[i].Location = new System.Drawing.Point(12 + (i % 3) * 70, 12 + (i / 3) * 70);
				this.button_Cells[i].Name = "button_Cell" + i.ToString();
				this.button_Cells[i].Size = new System.Drawing.Size(64, 64);
				this.button_Cells[i].TabIndex = i;
				this.button_Cells[i].Click += new System.EventHandler(this.button_Cell_Click);
				this.Controls.Add(this.button_Cells[i]);
			}
			// 
			// label_Status
			// 
			this.label_Status.Location = new System.Drawing.Point(12, 228);
			this.label_Status.Name = "label_Status";
			this.label_Status.Size = new System.Drawing.Size(110, 23);
			this.label_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// button_NewGame
			// 
			this.button_NewGame.Location = new System.Drawing.Point(128, 228);
			this.button_NewGame.Name = "button_NewGame";
			this.button_NewGame.Size = new System.Drawing.Size(90, 23);
			this.button_NewGame.TabIndex = 9;
			this.button_NewGame.Text = "New Game";
			this.button_NewGame.Click += new System.EventHandler(this.button_NewGame_Click);
			// 
			// frmTicTacToe
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(230, 263);
			this.Controls.Add(this.label_Status);
			this.Controls.Add(this.button_NewGame);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmTicTacToe";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Tic Tac Toe";
			this.ResumeLayout(false);
		}
	}
}
