/*
 * Passes an exception with an inner cause to HandleErrorOfLastResort under the source name
 * CoreTest. It then requires exactly one log file ending in _CoreTest.log in the log folder,
 * holding the source and both messages.
 */
using System;
using System.IO;
using Obtaza.PrideLia;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class ErrorOfLastResortTests : CoreTestBase
    {
        [Fact]
        public void ErrorIsLoggedToAFile()
        {
            ComponentManager.HandleErrorOfLastResort("CoreTest", new InvalidOperationException("Posting failed", new Exception("Inner cause")));

            string[] logs = Directory.GetFiles(ComponentManager.ApplicationFolderPathLog, "*_CoreTest.log");
            string log = File.ReadAllText(Assert.Single(logs));
            Assert.Contains("Throwing Source: CoreTest", log);
            Assert.Contains("Posting failed", log);
            Assert.Contains("Inner cause", log);
        }
    }
}
