/*
 * Holds shared colour settings for question indicators: back and fore colours while an exam runs
 * (marked versus answered), and back, fore and border colours when an exam is analysed, split by
 * correct or not and marked or not. The fields are public, static and not readonly, so one
 * assignment changes the colour for every later reader in the process.
 */
using System.Drawing;

namespace briraRo.windows
{
  public class _Variables
  {
    public _Variables()
    {
    }
    /// <summary>
    /// Marked and answered use different colour pairs so the two states can be told apart during a
    /// run.
    /// </summary>
    public static Color static_ExamRun_QuestionMarkedBackColor = Color.Yellow;
    public static Color static_ExamRun_QuestionMarkedForeColor = Color.Black;
    public static Color static_ExamRun_QuestionAnsweredBackColor = Color.Blue;
    public static Color static_ExamRun_QuestionAnsweredForeColor = Color.White;
    /// <summary>
    /// In analysis the back colour shows correctness (green or red), while the border shows
    /// marking: yellow when marked, otherwise the same as the back colour so no separate border
    /// shows.
    /// </summary>
    public static Color static_ExamAnalyse_QuestionCorrect_MarkedBackColor = Color.Green;
    public static Color static_ExamAnalyse_QuestionCorrect_MarkedForeColor = Color.Black;
    public static Color static_ExamAnalyse_QuestionCorrect_MarkedBorderColor = Color.Yellow;
    public static Color static_ExamAnalyse_QuestionCorrect_NotMarkedBackColor = Color.Green;
    public static Color static_ExamAnalyse_QuestionCorrect_NotMarkedForeColor = Color.Black;
    public static Color static_ExamAnalyse_QuestionCorrect_NotMarkedBorderColor = Color.Green;
    public static Color static_ExamAnalyse_QuestionNotCorrect_MarkedBackColor = Color.Red;
    public static Color static_ExamAnalyse_QuestionNotCorrect_MarkedForeColor = Color.Black;
    public static Color static_ExamAnalyse_QuestionNotCorrect_MarkedBorderColor = Color.Yellow;
    public static Color static_ExamAnalyse_QuestionNotCorrect_NotMarkedBackColor = Color.Red;
    public static Color static_ExamAnalyse_QuestionNotCorrect_NotMarkedForeColor = Color.Black;
    public static Color static_ExamAnalyse_QuestionNotCorrect_NotMarkedBorderColor = Color.Red;
  }
}
