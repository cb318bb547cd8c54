using System.Text;
using Xunit;

namespace Entities.Tests
{
    public class PackageSectionsTests
    {
        [Fact]
        public void HashSumIsBase64OfSha1AndTellsAChangedChunk()
        {
            // SHA-1("abc") = a9993e36 4706816a ba3e2571 7850c26c 9cd0d89d (FIPS 180 test vector).
            Assert.Equal("qZk+NkcGgWq6PiVxeFDCbJzQ2J0=", PackageSections.generateHashSum(Encoding.ASCII.GetBytes("abc")));

            // The launcher keeps a downloaded chunk only when the sum of its data equals the sent CheckSum.
            var section = new PackageSections { Data = Encoding.ASCII.GetBytes("PK\u0003\u0004chunk") };
            section.CheckSum = PackageSections.generateHashSum(section.Data);
            section.Data[4] ^= 1;
            Assert.NotEqual(section.CheckSum, PackageSections.generateHashSum(section.Data));
        }
    }
}
