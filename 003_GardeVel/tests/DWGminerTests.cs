using System;
using GardeVel;
using Xunit;

public class DWGminerTests
{
    // Every job of the library starts with new DWGminer(), as the programs create it; the licence
    // check in the static constructor refuses this build before the instance constructor runs.
    [Fact]
    public void LicenceCheckRefusesThisBuild()
    {
        TypeInitializationException error = Assert.Throws<TypeInitializationException>(() => new DWGminer());
        Assert.IsType<DivideByZeroException>(error.InnerException);
    }
}
