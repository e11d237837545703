using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading;
using bradavel.data;
using bradavel.data.enums;
using bradavel.foundation.datetime;
using bradavel.misc.actions;
using bradavel.misc.ecall;
using bradavel.misc.imaging;
using bradavel.misc.periodicity;
using bradavel.misc.video;
using Xunit;
using F = bradavel.misc.enums.clsEnums.Frequencies;
using DF = bradavel.misc.enums.clsEnums.DayFrequencies;

namespace Libraries.Tests
{
    public class MiscTests
    {
        private readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "libraries-tests-misc")).FullName;

        private static string Day(DateTime date)
        {
            return new clsDateTime().GetDateFormated("YYYYMMDD", date, 0) + date.ToString(" HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
        }

        private static string NextDay(Func<DayOfWeek, bool> matches)
        {
            DateTime day = DateTime.Today.AddDays(1);
            while (!matches(day.DayOfWeek)) day = day.AddDays(1);
            return Day(day.AddHours(8));
        }

        [Fact]
        public void NextScheduleForEachPeriodicity()
        {
            DateTime last = new DateTime(2024, 1, 31, 8, 30, 0);
            clsPeriodicities p = new clsPeriodicities();
            Assert.Equal("20240131 08:30:10", Day(p.GetNextSchedule(last, F.second, 10, 0)));
            Assert.Equal("20240131 08:45:00", Day(p.GetNextSchedule(last, F.minute, 15, 0)));
            Assert.Equal("20240131 11:00:00", Day(p.GetNextSchedule(last, F.hour, 2, 30, F.minute)));
            Assert.Equal("20240215 08:30:00", Day(p.GetNextSchedule(last, F.week, 2, 1, F.day)));
            Assert.Equal("20240229 08:30:00", Day(p.GetNextSchedule(last, F.month, 1, 0)));
            Assert.Equal("20240430 08:30:00", Day(p.GetNextSchedule(last, F.quarter, 1, 0, F.month)));
            Assert.Equal("20250131 08:30:00", Day(p.GetNextSchedule(last, F.year, 1, 0, F.month)));
            Assert.Throws<NotImplementedException>(() => p.GetNextSchedule(last, F.custom, 1, 0));

            // Day schedules count days of the embedded calendar, from today on.
            clsPeriodicities days = new clsPeriodicities(F.day);
            DateTime today = DateTime.Today.AddHours(8);
            Assert.Equal("20240202 11:30:00", Day(days.GetNextSchedule(last, F.day, 2, 3, F.hour, DF.daily)));
            Assert.Equal(NextDay(d => d == DayOfWeek.Monday), Day(days.GetNextSchedule(today, F.day, 1, 0, F.day, DF.weekdays, bradavel.misc.enums.clsEnums.Weekdays.Monday)));
            Assert.Equal(NextDay(d => d != DayOfWeek.Saturday && d != DayOfWeek.Sunday), Day(days.GetNextSchedule(today, F.day, 1, 0, F.day, DF.workdays)));
            Assert.Equal(NextDay(d => d == DayOfWeek.Saturday || d == DayOfWeek.Sunday), Day(days.GetNextSchedule(today, F.day, 1, 0, F.day, DF.nonworkdays)));
            // A run on an earlier matching day is followed by the next matching day, not by itself.
            Assert.Equal(Day(today), Day(days.GetNextSchedule(today.AddDays(-1), F.day, 1, 0, F.day, DF.weekdays, (bradavel.misc.enums.clsEnums.Weekdays)127)));
        }

        [Fact]
        public void SkippedRunsAreCaughtUpOverALongGapWithTheOffsetInItsOwnUnit()
        {
            clsPeriodicities p = new clsPeriodicities { input_RunMissedDates = false };
            DateTime now = DateTime.Now;
            // A one-second series thirty days behind: one call per missed second would overflow the stack.
            Assert.InRange(p.GetNextSchedule(now.AddDays(-30), F.second, 1, 0), now, DateTime.Now.AddSeconds(2));
            // 11 minutes behind a 10-minute series with a 30-second offset is missed, so the next run lies ahead.
            Assert.InRange(p.GetNextSchedule(now.AddMinutes(-11), F.minute, 10, 30, F.second), now.AddMinutes(9), now.AddMinutes(11));
            Assert.InRange(p.GetNextSchedule(now.AddHours(-3), F.hour, 2, 30, F.minute), now.AddHours(1.5), now.AddHours(2.5));
            Assert.InRange(p.GetNextSchedule(now.AddDays(-2), F.day, 1, 3, F.hour, DF.daily), now.AddHours(5), now.AddHours(7));
            Assert.InRange(p.GetNextSchedule(now.AddDays(-18), F.week, 2, 1, F.week), now.AddDays(2), now.AddDays(4));
        }

        [Fact]
        public void ImageIsResizedConvertedAndThumbnailedAndVideoGivesAThumbnail()
        {
            string picture = Path.Combine(folder, "picture.jpg"), video = Path.Combine(folder, "video.mp4");
            Stubs.Run("ffmpeg", "-y -loglevel error -f lavfi -i testsrc=size=600x400 -frames:v 1 " + picture);
            Stubs.Run("ffmpeg", "-y -loglevel error -f lavfi -i testsrc=duration=1:size=320x240:rate=25 -pix_fmt yuv420p " + video);

            clsImaging imaging = new clsImaging("75L");
            using (Bitmap bitmap = new Bitmap(picture))
            {
                Assert.Equal(new Size(225, 150), imaging.GetImageResized(bitmap, 150, 0).Size);
                Assert.Equal(new Size(300, 200), imaging.GetThumbnail(bitmap, 0, 300).Size);
                Assert.Equal(ImageFormat.Png.Guid, imaging.GetConverted(bitmap, "png").RawFormat.Guid);
                using (Bitmap jpeg = new Bitmap(imaging.GetConvertedAsMemoryStream(bitmap, "jpg")))
                {
                    Assert.Equal(ImageFormat.Jpeg.Guid, jpeg.RawFormat.Guid);
                }
                using (Bitmap thumbnail = new Bitmap(imaging.GetThumbnailAsMemoryStream(bitmap, "png", SizeType.Width, 60)))
                {
                    Assert.Equal(new Size(60, 40), thumbnail.Size);
                }
            }

            using (Bitmap frame = new clsVideo().GetThumbnail(video, 0.5f))
            {
                Assert.Equal(new Size(320, 240), frame.Size);
            }
            MemoryStream first = new clsVideo().GetThumbnailAsMemoryStream(video);
            Assert.Equal(new byte[] { 0xFF, 0xD8 }, first.ToArray().Take(2));
        }

        [Fact]
        public void ExecuteActionRunsTheProgram()
        {
            string file = Path.Combine(folder, Guid.NewGuid().ToString("N") + ".txt");
            new clsActions().DoActions(new[] { "{execute}/bin/sh{arguments}-c \"echo done > " + file + "\"" });

            for (Stopwatch watch = Stopwatch.StartNew(); !File.Exists(file) && watch.Elapsed.TotalSeconds < 20; Thread.Sleep(100)) { }
            Thread.Sleep(200);
            Assert.Equal("done", File.ReadAllText(file).Trim());
        }

        [Fact]
        public void OffsetFreeScheduleGivesTheNextQuarterAndYear()
        {
            DateTime last = new DateTime(2024, 1, 31, 8, 30, 0);
            Assert.Equal("20240430 08:30:00", Day(new clsPeriodicities().GetNextSchedule(last, F.quarter, 1, 0)));
            Assert.Equal("20250131 08:30:00", Day(new clsPeriodicities().GetNextSchedule(last, F.year, 1, 0)));
        }

        [Fact]
        public void SqlActionRunsTheStatementThroughClsData()
        {
            string group = "libraries-tests " + Guid.NewGuid().ToString("N");
            new clsActions().DoActions(new[] { "{sql}INSERT INTO [_BRADAVEL].[_reporting].[Groups] ([Group]) VALUES (''" + group + "''){sqlserver}" + Stubs.SqlServer });

            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, Stubs.SqlServer);
            string select = "FROM [_BRADAVEL].[_reporting].[Groups] WHERE [Group] = '" + group + "'";
            Assert.Equal("1", data.GetValue("SELECT COUNT(*) " + select, 0, 0).ToString());
            data.ExecuteQuery("DELETE " + select);
        }

        [Fact]
        public void SmsAndFaxReachTheServiceOncePerRecipient()
        {
            bradavel.references.ecall.eCall.static_URL = Stubs.eCallURL;
            string marker = Guid.NewGuid().ToString("N");
            clseCall eCall = new clseCall();

            eCall.SendSMS("0041440000000", new[] { "0041790000001", "0041790000002" }, "Exam tomorrow " + marker);
            string[] sms = Stubs.WaitForFiles("ecall", marker, 2);
            Wait(() => eCall.return_SendStatusSMS);
            Assert.Equal("", eCall.return_SendErrorSMS);
            Assert.Equal("OK", eCall.return_SendStatusSMS);
            Assert.Equal(2, sms.Length);
            Assert.Contains(sms, s => s.Contains("<Address>0041790000001</Address>"));
            Assert.Contains(sms, s => s.Contains("<Address>0041790000002</Address>"));
            Assert.All(sms, s => Assert.Contains("<Message>Exam tomorrow " + marker + "</Message>", s));

            eCall.SendFAX("0041440000000", new[] { "0041440000009" }, "Exam", "Results " + marker);
            string fax = Stubs.WaitForFiles("ecall", "Results " + marker, 1).Single();
            Wait(() => eCall.return_SendStatusFAX);
            Assert.Equal("OK", eCall.return_SendStatusFAX);
            Assert.Contains("<Address>0041440000009</Address>", fax);
            Assert.Contains("<Message>Results " + marker + "</Message>", fax);
        }

        [Fact]
        public void SmsWithoutTextComesBackAsTheServiceError()
        {
            bradavel.references.ecall.eCall.static_URL = Stubs.eCallURL;
            clseCall eCall = new clseCall();
            eCall.SendSMS("0041440000000", new[] { "0041790000001" }, "");
            Wait(() => eCall.return_SendErrorSMS);
            Assert.Equal("11200 MsgNoCharacters", eCall.return_SendErrorSMS);
            Assert.Equal("", eCall.return_SendStatusSMS);
        }

        private static void Wait(Func<string> result)
        {
            for (Stopwatch watch = Stopwatch.StartNew(); result() == "" && watch.Elapsed.TotalSeconds < 20; Thread.Sleep(100)) { }
        }
    }
}
