/*
 * Checks the unit converter, setting its from and to units at the start of each test.
 */
using MilaBex;
using Xunit;

// Conversion settings and WinForms state are shared statics, so tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MilaBex.Tests
{
    public class ConversionTests
    {
        [Fact]
        public void MillimetresConvertToInchesAndBack()
        {
            UnitConverter.SetConversationTypes(UnitType.Mm, UnitType.In);

            // 254 mm at 25.4 mm per inch is 10 inches.
            Assert.Equal(10, UnitConverter.ConvertTo(254), 9);
            Assert.Equal("10.00 in", UnitConverter.FormatTo(254));
            Assert.Equal(254, UnitConverter.ConvertFrom(10), 9);
        }

        [Fact]
        public void FractionSplitsInchesIntoFeetInchesAndThou()
        {
            UnitConverter.SetConversationTypes(UnitType.In, UnitType.In);

            // 27.5 inches splits into 2 feet, 3 inches and 0.5 inch, which is written as 500 thou.
            Assert.Equal("2' 3\" 500thou", UnitConverter.Fraction(27.5));
            Assert.Equal("250thou", UnitConverter.Fraction(0.25));
        }
    }
}
