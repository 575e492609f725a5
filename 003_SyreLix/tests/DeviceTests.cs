using System.Collections.Concurrent;
using System.Linq;
using System.Threading;
using Xunit;

namespace SyreLix.Tests
{
    public class DeviceTests
    {
        /// <summary>
        /// A throwaway T supplies the ScanSettings, and USDInternalCreateInstance then opens the
        /// device at the link. The cast passes its null result through unchanged when nothing
        /// matches.
        /// </summary>
        private static T Open<T>(string link) where T : EDevice, new()
        {
            var type = new T();
            return (T)type.USDInternalCreateInstance(link, type.ScanSettings);
        }

        [Fact]
        public void QsbCallsReachTheDevice()
        {
            using (var standIn = new StandIn("/dev/ttyUSB96", "--serial 4242"))
            {
                var qsb = Open<QSB_S>(standIn.Link);
                var events = new ConcurrentQueue<RegisterChangeEventArgs>();
                // The handler runs off the test thread, so events go into a concurrent queue.
                qsb.OnRegisterValueChanged += (s, a) => events.Enqueue(a);
                Assert.Equal(4242u, qsb.SerialNumber);
                Assert.Equal(standIn.Link, qsb.ToString());

                qsb.SetCount(100);
                // With the count set to 100, the call returns the current count, 100.
                Assert.Equal(100u, qsb.StreamEncoderCount(1, 0));
                // Turning 3 from 100 must raise an EncoderCount event with value 103.
                standIn.Type("turn 3");
                Assert.True(StandIn.WaitFor(() => events.Any(e => e.Register == QSB.Register.EncoderCount && e.Value == 103)));
                standIn.Type("inputs 5");
                Assert.True(StandIn.WaitFor(() => qsb.StreamIO() == 5));
                standIn.Type("inputs 4");
                Assert.True(StandIn.WaitFor(() => events.Any(e => e.Register == QSB.Register.InputState && e.Value == 4)));

                // WriteRegister returns the value read back, 4 here.
                Assert.Equal(4u, qsb.WriteRegister(QSB.Register.InputConfig, 4));
                Assert.Equal(4u, qsb.ReadRegister(QSB.Register.InputConfig));
                qsb.SetMatch(7);
                qsb.SetTriggerOnMatch(true);
                Assert.Equal(7u, qsb.GetMatch());
                Assert.True(qsb.GetTriggerOnMatch());
                qsb.Close();
                Assert.False(qsb.IsOpen);
            }
        }

        [Fact]
        public void StreamingKeepsThresholdAndIntervalAndEndsOnRead()
        {
            using (var standIn = new StandIn("/dev/ttyUSB96"))
            {
                var qsb = Open<QSB_S>(standIn.Link);
                var counts = new ConcurrentQueue<RegisterChangeEventArgs>();
                qsb.OnRegisterValueChanged += (s, a) => counts.Enqueue(a);
                // Threshold 10 raises an event each time the count has moved by 10. Turning 35
                // gives 10, 20 and 30, but not 35, since 35 is only 5 past 30.
                qsb.StreamEncoderCount(10, 0);
                standIn.Type("turn 35");
                Assert.True(StandIn.WaitFor(() => counts.Any(c => c.Value == 30)));
                Assert.Equal(new uint[] { 10, 20, 30 }, counts.Select(c => c.Value));

                while (counts.TryDequeue(out _)) { }
                // Threshold 0 with interval 50 raises timed events instead, and their TimeStamps
                // must be at least 50 apart.
                qsb.StreamEncoderCount(0, 50);
                Assert.True(StandIn.WaitFor(() => counts.Count >= 3));
                var ticks = counts.Select(c => c.TimeStamp).ToArray();
                Assert.InRange(ticks.Length, 2, 6);
                Assert.All(ticks.Zip(ticks.Skip(1), (a, b) => b - a), gap => Assert.True(gap >= 50));

                // A register read ends streaming. The sleep lets events already sent arrive before
                // the queue is drained, so that turning 20 afterwards must raise nothing.
                qsb.ReadRegister(QSB.Register.EncoderCount);
                Thread.Sleep(100);
                while (counts.TryDequeue(out _)) { }
                standIn.Type("turn 20");
                Thread.Sleep(300);
                Assert.Empty(counts);
                qsb.Close();
            }
        }

        [Fact]
        public void MatchSetsStatusAndDrivesTheOutputPin()
        {
            using (var standIn = new StandIn("/dev/ttyUSB96"))
            {
                var qsb = Open<QSB_S>(standIn.Link);
                // One entry per pin; only pin 0 is set, as an alternate output that is active low.
                var direction = new QSB.IODirection[4];
                direction[0] = QSB.IODirection.dioAlternateDigitalOutput;
                var polarity = new QSB.InterruptPolarity[4];
                polarity[0] = QSB.InterruptPolarity.dioActiveLow;
                qsb.SetIOConfiguration(direction, new[] { true, false, false, false }, polarity, true);
                qsb.WriteRegister(QSB.Register.InputInterruptConfig, 0);
                qsb.SetMatch(5);
                qsb.SetTriggerOnMatch(true);
                // The active-low pin reads 1 in InputState while no match has occurred.
                Assert.Equal(1u, qsb.ReadRegister(QSB.Register.InputState));

                // Reaching the match value 5 sets Status bit 0 and drives pin 0 active, so it
                // reads 0.
                qsb.SetCount(5);
                Assert.Equal(1u, qsb.ReadRegister(QSB.Register.Status) & 1);
                Assert.Equal(0u, qsb.ReadRegister(QSB.Register.InputState));
                qsb.ClearStatus();
                Assert.Equal(0u, qsb.ReadRegister(QSB.Register.Status));

                // With trigger-on-match off, the same match leaves Status at 0.
                qsb.SetTriggerOnMatch(false);
                qsb.SetCount(5);
                Assert.Equal(0u, qsb.ReadRegister(QSB.Register.Status));
                qsb.Close();
            }
        }

        [Fact]
        public void EquadSettingsShareTheConfigurationByte()
        {
            using (var standIn = new StandIn("/dev/ttyUSB97", "--product EQUAD --serial 77"))
            {
                var equad = Open<EQUAD>(standIn.Link);
                Assert.True(equad.Enabled);
                // Unlike QSB_S, whose ToString gives the link, EQUAD gives its product name.
                Assert.Equal("EQUAD", equad.ToString());
                equad.InputMode = EQUAD.eInputMode.UpAndDownClock;
                equad.InputTriggerPolarity = EQUAD.eInputTriggerPolarity.FallingEdge;
                equad.OutputQuadratureMode = EQUAD.eOutputQuadratureMode.X4;
                equad.DebounceTime = 9;
                // All four settings are packed into one Configuration byte. Switching InputMode
                // turns 0x79 into 0x69, a change of 0x10 only, while polarity and debounce read
                // back unchanged.
                Assert.Equal(0x79, equad.Configuration);
                equad.InputMode = EQUAD.eInputMode.ClockAndDirection;
                Assert.Equal(0x69, equad.Configuration);
                Assert.Equal(EQUAD.eInputTriggerPolarity.FallingEdge, equad.InputTriggerPolarity);
                Assert.Equal(9, equad.DebounceTime);
                equad.Close();
            }
            using (var standIn = new StandIn("/dev/ttyUSB97", "--product EQUAD --uninitialized"))
            {
                var equad = Open<EQUAD>(standIn.Link);
                Assert.False(equad.Enabled);
                equad.Close();
            }
        }

        [Fact]
        public void NoDeviceOrAnotherTypeGivesNull()
        {
            Assert.Null(Open<QSB_S>("/dev/ttyS0"));
            using (var standIn = new StandIn("/dev/ttyUSB96"))
            {
                Assert.Null(Open<EQUAD>(standIn.Link));
                var qsb = Open<QSB_S>(standIn.Link);
                Assert.True(qsb.IsOpen);
                qsb.Close();
            }
        }
    }
}
