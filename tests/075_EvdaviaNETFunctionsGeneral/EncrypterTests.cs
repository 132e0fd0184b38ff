using System;
using System.Text.RegularExpressions;
using Evdavia.NET.Functions.General;
using Xunit;

public class EncrypterTests
{
    const string Key = "TestKey#1";

    [Fact]
    public void ScrambledPasswordIsReadBackByTheCoreLogic()
    {
        string scrambled = new CAsciiScrambler(Key).Scramble("db-Passw0rd'\\");

        Assert.Matches(new Regex(@"^\d+(;\d+)*$"), scrambled);
        Assert.Equal("db-Passw0rd'\\", new Encrypter().BICoreLogic_Unscramble(scrambled, Key));
        Assert.Equal("", new Encrypter().BICoreLogic_Unscramble("", Key));
    }

    [Fact]
    public void MultiLanguageScrambleRoundTripsNonAnsiPasswords()
    {
        var mls = new CAsciiUnicodeScrambler(Key);
        string scrambled = mls.Scramble("Пароль-密码");

        Assert.Equal("Пароль-密码", mls.UnScramble(scrambled));
        Assert.Equal("", mls.Scramble(""));
    }

    [Theory]
    [InlineData(false, "", "Invalid Encryption caller attempt.")]
    [InlineData(true, "B_L_A_N_K_P_A_S_S_W_O_R_D", "Invalid Encryption call attempt.")]
    public void EncrypterRefusesCallersWithoutTheUsagePin(bool withCaller, string pin, string message)
    {
        object caller = withCaller ? new object() : null;
        var encrypter = new Encrypter(ref caller, pin);

        Assert.Equal(message, Assert.Throws<Exception>(() => encrypter.Encrypt("pw", "True")).Message);
    }
}
