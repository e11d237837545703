using System.Linq;
using System.Windows.Forms;
using bradavel.games.tictactoe;
using Xunit;

namespace Start.Tests
{
    public class GameTests
    {
        private static string Play(Form _Game, params int[] _Cells)
        {
            foreach (int i in _Cells) { ((Button)_Game.Controls["button_Cell" + i]).PerformClick(); }
            return _Game.Controls["label_Status"].Text;
        }

        [Fact]
        public void ThreeInARowWinsAndEndsTheGame()
        {
            // Loaded as frmMain's Ctrl+Shift+G does.
            new bradavel.windows.@dynamic.clsDynamic().ShowForm(bradavel.foundation._Variables.static_ExecutablePath + "bradavel.games.dll", "bradavel.games.tictactoe", "frmTicTacToe", false);
            using (Form _Game = Application.OpenForms.Cast<Form>().Single(f => f.Name == "frmTicTacToe"))
            {
                // X 0, O 3, X 0 again (taken: ignored), X 1, O 4, X 2: the top row.
                Assert.Equal("X to move", Play(_Game, 0, 3, 0));
                Assert.Equal("X wins", Play(_Game, 1, 4, 2));
                Assert.Equal("X wins", Play(_Game, 5));
                Assert.Equal("", _Game.Controls["button_Cell5"].Text);
            }
        }

        [Fact]
        public void FullBoardWithoutALineIsADraw()
        {
            using (frmTicTacToe _Game = new frmTicTacToe())
            {
                _Game.Show();
                Assert.Equal("Draw", Play(_Game, 0, 1, 2, 4, 3, 5, 7, 6, 8));
            }
        }
    }
}
