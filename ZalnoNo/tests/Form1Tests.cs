using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace ZalnoNo.Tests
{
	// Each test drives Form1 as the program creates it; Start finds the server through CreateObject.
	public class Form1Tests : IDisposable
	{
		/// <summary>
		/// xUnit makes a new instance for each test, so each test gets a fresh form that its own
		/// constructor has started.
		/// </summary>
		readonly Form1 form = new Form1();
		// Set when a box that a callback fills is changed off the form's own thread.
		bool offUiThread;

		public Form1Tests()
		{
			form.Show();
			form.StartALVOVIKOpc.PerformClick();
			foreach (TextBox box in new[] { form.TextBox_ReadVal, form.TextBox_WriteResult, form.TextBox_DataValue0 })
				box.TextChanged += (s, e) => offUiThread |= form.InvokeRequired;
		}

		public void Dispose()
		{
			if (form.ExitALVOVIKOpc.Enabled) form.ExitALVOVIKOpc.PerformClick();
			form.Dispose();
		}

		// Lets the callbacks, which come from another thread, arrive while the form's messages are handled.
		static bool WaitFor(Func<bool> done)
		{
			// Polls every 20 ms for up to 5 s and returns the last check, so false means the
			// condition still failed at the deadline.
			for (DateTime until = DateTime.Now.AddSeconds(5); !done() && DateTime.Now < until; Thread.Sleep(20))
				Application.DoEvents();
			return done();
		}

		void Write(string value)
		{
			form.TextBox_WriteValue.Text = value;
			// The box is emptied first so the wait ends on this write's answer, since each success
			// brings the same text.
			form.TextBox_WriteResult.Text = "";
			form.WriteOpc.PerformClick();
			Assert.True(WaitFor(() => form.TextBox_WriteResult.Text != ""));
		}

		[Fact]
		public void StartMakesReadWriteExitAndActiveUsable()
		{
			Assert.False(form.StartALVOVIKOpc.Enabled);
			Assert.True(form.ReadFromOpc.Enabled && form.WriteOpc.Enabled && form.ExitALVOVIKOpc.Enabled && form.CheckBox_Active.Enabled);
		}

		[Fact]
		public void ReadShowsTheWrittenValueWithQualityAndTimeStamp()
		{
			Write("1234");
			form.ReadFromOpc.PerformClick();
			Assert.True(WaitFor(() => form.TextBox_TimeStamp.Text != ""));
			Assert.Equal("1234", form.TextBox_ReadVal.Text);
			Assert.Equal("Good", form.TextBox_ReadQuality.Text);
			Assert.InRange(DateTime.Parse(form.TextBox_TimeStamp.Text), DateTime.UtcNow.AddMinutes(-1), DateTime.UtcNow);
			Assert.False(offUiThread);
		}

		[Fact]
		public void WriteShowsTheServersTextForSuccess()
		{
			Write("4321");
			Assert.Equal("The operation succeeded.", form.TextBox_WriteResult.Text);
			Assert.False(offUiThread);
		}

		[Fact]
		public void WriteOfNoNumberShowsTheTextOfItsError()
		{
			Write("abc");
			Assert.Equal("The value is no number of the item's type.", form.TextBox_WriteResult.Text);
		}

		[Fact]
		public void ActiveSendsBothWordsAndTheirChangesUntilUnchecked()
		{
			Write("100");
			form.CheckBox_Active.Checked = true;
			// On activation each active item is sent once: the first holds the 100 just written,
			// and the second is still 0 because nothing wrote it.
			Assert.True(WaitFor(() => form.TextBox_TimeStamp1.Text != ""));
			Assert.Equal("100", form.TextBox_DataValue0.Text);
			Assert.Equal("0", form.TextBox_DataValue1.Text);
			Assert.Equal("Good", form.TextBox_DataQuality1.Text);
			Write("101");
			Assert.True(WaitFor(() => form.TextBox_DataValue0.Text == "101"));
			Assert.False(offUiThread);
			form.CheckBox_Active.Checked = false;
			Write("102");
			// This wait is expected to time out, which shows that no change came after unchecking,
			// so the test takes at least five seconds.
			Assert.False(WaitFor(() => form.TextBox_DataValue0.Text == "102"));
		}

		[Fact]
		public void ExitEmptiesTheBoxesAndStartWorksAgain()
		{
			Write("7");
			form.ReadFromOpc.PerformClick();
			Assert.True(WaitFor(() => form.TextBox_TimeStamp.Text != ""));
			form.ExitALVOVIKOpc.PerformClick();
			Assert.Equal("", form.TextBox_ReadVal.Text + form.TextBox_ReadQuality.Text + form.TextBox_TimeStamp.Text + form.TextBox_WriteResult.Text);
			Assert.True(form.StartALVOVIKOpc.Enabled);
			Assert.False(form.ReadFromOpc.Enabled || form.WriteOpc.Enabled || form.ExitALVOVIKOpc.Enabled);
			form.StartALVOVIKOpc.PerformClick();
			Assert.True(form.ExitALVOVIKOpc.Enabled);
		}

		[Fact]
		public void TimeStampTakesTheLowHalfAsUnsigned()
		{
			var ft = new OpcRcw.Da.FILETIME { dwHighDateTime = 30000000, dwLowDateTime = -1 };
			MethodInfo toDateTime = typeof(Form1).GetMethod("OPCTimeToDateTime", BindingFlags.NonPublic | BindingFlags.Instance);
			// A low half of -1 is the bits 0xFFFFFFFF, so the expected file time is 30000000 *
			// 2^32 + 4294967295; sign-extending it would give 30000000 * 2^32 - 1 instead.
			Assert.Equal(DateTime.FromFileTimeUtc(30000000L * 0x100000000L + 0xFFFFFFFFL), toDateTime.Invoke(form, new object[] { ft }));
		}
	}
}
