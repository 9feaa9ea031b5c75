using DevExpress.UserSkins;
using Xunit;

namespace tests.cs
{
    public class SkinTests
    {
        [Fact]
        public void SkinInfoNamesTheSkinAndItsResourcePrefix()
        {
            var info = new PriteBex().SkinInfo1;
            Assert.Equal(new[] { "VelviRio", "velvirio." }, info);
        }
    }
}
