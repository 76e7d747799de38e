using System;
using Dranetia.UniversalKeyboard.Kbd5000;
using Xunit;

namespace Suite.Tests
{
    public class UniversalKeyboardTests
    {
        [Fact]
        public void Manager_StartsAndFindsNoKeyboardWhereNoneIsAttached()
        {
            int events = 0;
            var manager = new Kbd5000Mgr();
            manager.KeyboardInserted += (s, e) => events++;
            manager.KeyboardRemoved += (s, e) => events++;

            manager.StopKeyboardLights();
            Assert.Null(KbdBase.FindSpecifiedDevice(4970, 527));
            Assert.Equal(0, events);
        }
    }
}
