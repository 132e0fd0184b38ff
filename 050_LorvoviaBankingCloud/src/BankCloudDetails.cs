/*
 * Bank cloud details whose organization ID is not held in the object but read from and written to
 * the injected settings' secure store.
 */
using Lorvovia.BankingCloud.Interfaces;
using Sage.BankingCloud.Common.BusinessLogic;
using System;

namespace Lorvovia.BankingCloud
{
  /// <summary>
  /// Class to allow settings for this product
  /// </summary>
  public class BankCloudDetails : DefaultBankCloudDetails
  {
    private readonly ISettings _settings;

    public BankCloudDetails(ISettings settings)
    {
      _settings = settings ?? throw new ArgumentNullException(nameof(settings));
    }

    public override string OrgID
    {
      // Falls back to an empty string when no organization has been stored.
      get => _settings.ReadSecureValue("Organization", string.Empty);
      set => _settings.WriteSecureValue("Organization", value);
    }
  }
}
