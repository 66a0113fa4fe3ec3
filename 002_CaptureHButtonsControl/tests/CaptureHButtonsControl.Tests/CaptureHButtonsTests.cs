using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace CaptureHButtonsControl.Tests
{
    /// <summary>
    /// The component as a program uses it, unlicensed: every test runs behind the trial check.
    /// </summary>
    public class CaptureHButtonsTests : IDisposable
    {
        private readonly CaptureHButtons buttons = new CaptureHButtons();
        private readonly CaptureHButtons other = new CaptureHButtons();
        private readonly List<int[]> pressed = new List<int[]>();

        public CaptureHButtonsTests()
        {
            Device.Buttons("4070", "4071");
        }

        public void Dispose()
        {
            buttons.Dispose();
            other.Dispose();
            foreach (Form notice in Device.Notices())
            {
                notice.Dispose();
            }
        }

        private void Subscribe()
        {
            buttons.RegisteredButtonPressed += (code, param) => pressed.Add(new[] { code, param });
        }

        [Fact]
        public void SetLicenseRefusesAKeyThatIsNotOneOfItsFive()
        {
            Assert.False(buttons.SetLicense("My Sample", "0000-0000"));
            buttons.RegisterButton(112);
            Assert.Single(Device.Notices());
        }

        [Fact]
        public void RegisterAllButtonsRegistersTheSubkeysStartingWith40AndSkipsTheRest()
        {
            Device.Buttons("4070", "40C1", "Settings", "C140", "0040-806E");
            Assert.True(buttons.RegisterAllButtons());
            Assert.True(buttons.UnregisterButton(112));
            Assert.True(buttons.UnregisterButton(0xC1));
            buttons.RegisterAllButtons();
            Assert.Single(Device.Notices());
        }

        [Fact]
        public void RegisterAllButtonsFailsWhereAnotherWindowHoldsACodeAndKeepsTheOthers()
        {
            Subscribe();
            Assert.True(other.RegisterButton(113));
            Assert.False(buttons.RegisterAllButtons());
            Device.Press(Keys.F1);
            Assert.Equal(112, pressed.First()[0]);
        }

        [Fact]
        public void RegisterButtonRecordsNothingWhenTheSystemRefuses()
        {
            Assert.True(buttons.RegisterButton(112));
            Assert.False(other.RegisterButton(112));
            Assert.True(other.UnregisterAllButtons());
        }

        [Fact]
        public void UnregisterButtonReleasesOnlyACodeItHolds()
        {
            Subscribe();
            buttons.RegisterButton(112);
            Assert.False(buttons.UnregisterButton(113));
            Assert.True(buttons.UnregisterButton(112));
            Device.Press(Keys.F1);
            Assert.Empty(pressed);
            // Forgotten: nothing is left for UnregisterAllButtons to fail on.
            Assert.True(buttons.UnregisterAllButtons());
        }

        [Fact]
        public void UnregisterAllButtonsReleasesEveryCodeAndKeepsTheList()
        {
            Subscribe();
            buttons.RegisterAllButtons();
            Assert.True(buttons.UnregisterAllButtons());
            Device.Press(Keys.F1);
            Device.Press(Keys.F2);
            Assert.Empty(pressed);
            // The codes stay listed, so a second release fails, and registering again records none twice.
            Assert.False(buttons.UnregisterAllButtons());
            Assert.True(buttons.RegisterAllButtons());
            Assert.True(buttons.UnregisterAllButtons());
        }

        [Fact]
        public void RegisteredButtonPressedReportsEachPressAndReleaseOfAHeldCode()
        {
            Subscribe();
            buttons.RegisterButton(112);
            Device.Press(Keys.F1);
            Device.Press(Keys.F2);
            Device.Send(0x0100, Keys.F1);
            Device.Send(0x0101, Keys.F1);
            Assert.Equal(new[] { new[] { 112, 0x00700004 }, new[] { 112, 0x00701004 } }, pressed);
        }

        [Fact]
        public void MessageWindowDropsHotKeysForCodesNotListed()
        {
            using (Window window = new Window())
            {
                List<int> codes = new List<int>();
                window.HotKeyPressed += (code, param) => codes.Add(code);
                window.Send(112);
                window.registered_buttons.Add(112);
                window.Send(112);
                Assert.Equal(new[] { 112 }, codes);
            }
        }

        [Fact]
        public void EleventhCountedPressShowsTheReminderAndTheNoticeComesBack()
        {
            buttons.RegisterButton(112);
            Device.Notices().Single().Dispose();
            // Presses with no subscriber are not counted.
            Device.Press(Keys.F1);
            Subscribe();
            List<string> boxes = Device.Boxes(() =>
            {
                for (int press = 0; press < 5; press++)
                {
                    Device.Press(Keys.F1);
                }
            });
            Assert.Empty(boxes);
            Assert.Equal(new[] { "PocketPC Button SDK" }, Device.Boxes(() => Device.Press(Keys.F1)));
            Assert.Equal(12, pressed.Count);
            buttons.RegisterButton(113);
            Assert.Single(Device.Notices());
        }

        [Fact]
        public void DisposeReleasesTheButtons()
        {
            buttons.RegisterButton(112);
            buttons.Dispose();
            Assert.True(other.RegisterButton(112));
        }

        [Fact]
        public void TrialNoticeClosesWithItsCloseButton()
        {
            buttons.RegisterButton(112);
            Form notice = Device.Notices().Single();
            notice.Controls.OfType<Button>().Single().PerformClick();
            Assert.True(notice.IsDisposed);
        }

        private class Window : HButtonsMessageWindow
        {
            public void Send(int code)
            {
                Microsoft.WindowsCE.Forms.Message hotKey = Microsoft.WindowsCE.Forms.Message.Create(Hwnd, WM_HOTKEY, new IntPtr(code), IntPtr.Zero);
                WndProc(ref hotKey);
            }
        }
    }
}
