/*
 * xUnit tests that drive UcumEssenceService end to end. They cover conversion results and the
 * exception type for each kind of failure, agreement between Validate's Success flag and its error
 * list, canonical matching, and the shipped code and name lists with their version. Each test gets
 * a fresh instance, so the service field is not shared between tests.
 */
using System;
using Jalnoto.Ucum.Exceptions;
using Jalnoto.Ucum.Implementation;
using Jalnoto.Ucum.Utilities;
using Xunit;

namespace Jalnoto.Tests.Ucum
{
    public class UcumServiceTests
    {
        private readonly UcumEssenceService service = new UcumEssenceService();

        [Theory]
        [InlineData(1, "km", "m", 1000)]
        [InlineData(2.5, "[in_i]", "cm", 6.35)]
        [InlineData(100, "Cel", "[degF]", 212)]
        [InlineData(37, "Cel", "K", 310.15)]
        [InlineData(98.6, "[degF]", "Cel", 37)]
        [InlineData(1, "mg/dL", "g/L", 0.01)]
        [InlineData(2, "h", "min", 120)]
        [InlineData(7, "[pH]", "mmol/L", 0.0001)]
        public void Convert_GivesTheValueInTheTargetUnit(double value, string from, string to, double expected)
        {
            // The expected values arrive as double because attribute arguments cannot be decimal,
            // and are compared exactly after the cast. Example: 100 Cel becomes 373.15 K, which is
            // 212 [degF].
            Assert.Equal((decimal)expected, service.Convert((decimal)value, from, to));
        }

        [Fact]
        public void Convert_ReportsEachKindOfProblemAsABusinessException()
        {
            Assert.Throws<UcumConversionException>(() => service.Convert(1m, "kg", "m"));
            Assert.Throws<UcumParsingException>(() => service.Convert(1m, "foo", "m"));
            // The '}' sits at index 1, and Lexer reports it as position 2.
            UcumParsingException brace = Assert.Throws<UcumParsingException>(() => service.Convert(1m, "m}", "m"));
            Assert.Contains("unexpected character '}' at position 2", brace.Message);
            // A special unit combined with another unit is expected to be rejected by the handler
            // layer.
            Assert.Throws<UcumHandlerException>(() => service.Convert(1m, "Cel/h", "K/h"));
            // Zero mol/L falls below the range where ConvertFrom can take the logarithm.
            Assert.Throws<UcumHandlerException>(() => service.Convert(0m, "mol/L", "[pH]"));
        }

        [Theory]
        [InlineData("kg.m/s2", true)]
        [InlineData("10*3/uL", true)]
        [InlineData("/min", true)]
        [InlineData("{cells}", true)]
        [InlineData("kg/", false)]
        [InlineData("foo", false)]
        [InlineData("m(", false)]
        [InlineData("", false)]
        public void Validate_ReportsProblemsInTheResult(string unit, bool valid)
        {
            ValidationResult result = service.Validate(unit);
            Assert.Equal(valid, result.Success);
            // Both checks together require Success to be true exactly when the error list is
            // empty.
            Assert.Equal(valid, result.ValidationErrors.Count == 0);
        }

        [Fact]
        public void ValidateCanonicalsMatch_ComparesTheBaseUnits()
        {
            Assert.True(service.ValidateCanonicalsMatch("N", "kg.m/s2").Success);
            Assert.True(service.ValidateCanonicalsMatch("[degF]", "Cel").Success);
            ValidationResult mismatch = service.ValidateCanonicalsMatch("kg", "m");
            Assert.False(mismatch.Success);
            // The first mismatch message is expected to name kg's base unit in parentheses.
            Assert.Contains("(g)", mismatch.ValidationErrors[0]);
            Assert.False(service.ValidateCanonicalsMatch("foo", "m").Success);
        }

        [Fact]
        public void Lists_HoldTheShippedUnitsAndTheirNames()
        {
            string[] codes = service.GetAllKnownUnitsAsArray();
            foreach (string code in new[] { "m", "g", "K", "L", "mol", "h", "min", "s", "Hz", "N", "Pa", "J", "W", "%", "10*", "[in_i]", "[ft_i]", "[lb_av]", "Cel", "[degF]", "[pH]" })
                Assert.Contains(code, codes);
            // The name list must hold exactly one entry per known code.
            Assert.Equal(codes.Length, service.GetAllKnownUnitNamesAsArray().Length);
            Assert.Contains("degree Celsius", service.GetAllKnownUnitNames());
            Assert.Equal("2.1", service.UcumIdentification().Version);
        }
    }
}
