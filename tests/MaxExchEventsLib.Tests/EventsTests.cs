/*
 * Checks two things about MaxExchEvents. Encrypt's output is non-empty, differs from its input and
 * changes when one character of the input changes. Status and CurrentState handlers added to one
 * instance receive what a second instance raises and receive nothing once removed.
 */
using System.Collections.Generic;
using MaxExchEventsLib;
using Xunit;

namespace MaxExchEventsLib.Tests
{
    public class EventsTests
    {
        [Fact]
        public void EncryptTransformsItsInput()
        {
            MaxExchEvents events = new MaxExchEvents();
            string a, b;
            events.Encrypt("secret", out a);
            events.Encrypt("secreu", out b);
            Assert.False(string.IsNullOrEmpty(a));
            Assert.NotEqual("secret", a);
            Assert.NotEqual(a, b);
        }

        [Fact]
        public void HandlersFireWhenAnotherInstanceRaisesAndStopOnceRemoved()
        {
            MaxExchEvents listener = new MaxExchEvents();
            MaxExchEvents raiser = new MaxExchEvents();
            var statuses = new List<string>();
            var states = new List<int>();
            IMaxExchEvents_StatusEventHandler onStatus = s => statuses.Add(s);
            IMaxExchEvents_CurrentStateEventHandler onState = v => states.Add(v);

            listener.Status += onStatus;
            listener.CurrentState += onState;
            // The handlers see only the second argument of each RaiseEvent_ call: the text
            // "processing" and the state 3.
            raiser.RaiseEvent_Status(1, "processing");
            raiser.RaiseEvent_CurrentState(1, 3);
            Assert.Equal(new[] { "processing" }, statuses);
            Assert.Equal(new[] { 3 }, states);

            listener.Status -= onStatus;
            listener.CurrentState -= onState;
            raiser.RaiseEvent_Status(1, "gone");
            raiser.RaiseEvent_CurrentState(1, 4);
            // Single shows that "gone" and 4, raised after the handlers were removed, reached
            // neither list.
            Assert.Single(statuses);
            Assert.Single(states);

            // The last handler removed released the connection point; adding again looks it up anew.
            listener.Status += onStatus;
            raiser.RaiseEvent_Status(1, "again");
            listener.Status -= onStatus;
            Assert.Equal(new[] { "processing", "again" }, statuses);
        }
    }
}
