/*
 * ACH transaction codes. Processors cast a member to byte and write its number, so
 * LiveCheckingAccountCredit appears as 22.
 */
namespace COMLib.DataTypes
{
	public enum ACHAccountType
	{
		Undefined = -1,
		LiveCheckingAccountCredit = 22,
		LiveSavingsAccountCredit = 32,
		PrenoteCheckingAccountCredit = 23,
		PrenoteSavingsAccountCredit = 33,
		LiveCheckingAccountDebit = 27,
		LiveSavingsAccountDebit = 37,
		PrenoteCheckingAccountDebit = 28,
		PrenoteSavingsAccountDebit = 38
	}
}
