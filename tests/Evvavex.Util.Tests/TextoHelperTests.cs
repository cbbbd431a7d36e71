/*
 * Checks RemoveAcentos and TextoHelper.Substring, whose length is clipped at the end of the text:
 * 5 characters from index 4 of abcdef give ef.
 */
using Evvavex.Util;
using Xunit;

namespace Evvavex.Util.Tests
{
    public class TextoHelperTests
    {
        [Fact]
        public void TiraAcentosECorta()
        {
            Assert.Equal("Sao Joao", "São João".RemoveAcentos());
            Assert.Equal("cde", TextoHelper.Substring("abcdef", 2, 3));
            Assert.Equal("ef", TextoHelper.Substring("abcdef", 4, 5));
        }
    }
}
