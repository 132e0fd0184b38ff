using System;
using System.Collections;
using Xunit;

namespace GARMEFEN.Tests
{
    [Collection("repository")]
    public class SaasTests
    {
        static void Seed(Repository repo)
        {
            repo.Exec("insert into saas_country (id, name) values (1, 'South Africa')");
            repo.Exec("insert into saas_currency (id) values (7)");
            repo.Exec("insert into saas_currencymaster (id, code) values (7, 'ZAR')");
            repo.Exec("insert into saas_customer_type (id, name) values (1, 'Direct')");
            repo.Exec("insert into saas_language (id, name) values (1, 'English')");
            repo.Exec("insert into saas_purchasemethod (id, name) values (1, 'Online')");
        }

        [Fact]
        public void CustomerIsCreatedAndReadBack()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                var c = new CSAASCustomer { CustomerCountryId = 1, CustomerTypeId = 1, CustomerLanguageId = 1, FirstName = "Ann", LastName = "Smith", EmailAddress = "ann@example.com" };
                c.Save();
                new CSAASCustomer { CustomerCountryId = 1, CustomerTypeId = 1, CustomerLanguageId = 1, FirstName = "Bob", LastName = "Jones" }.Save();

                var back = new CSAASCustomer();
                Assert.True(back.GetByID(c.ID));
                Assert.Equal("Smith", back.LastName);
                Assert.Equal("ann@example.com", back.EmailAddress);
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select count(*) from saas_customer")));
                Assert.False(new CSAASCustomer().GetByID(99));
            }
        }

        [Fact]
        public void ProductPriceIsTheLatestOneInEffect()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                repo.Exec("insert into saas_country_sitecurrency (id, fk_country_id, fk_currencymaster_id, fk_currency_id) values (1, 1, 7, 7)");
                var p = new CSAASProduct { Name = "Ledger pack", Active = true };
                p.Save();
                foreach (var (days, price) in new[] { (-40, 100.0), (-10, 120.0), (30, 150.0) })
                    new CSAASProductPrice
                    {
                        FKProductID = p.ID, FKCountryID = 1, FKCurrencyID = 7, Price = price,
                        FKSubscriptionUnitID = (long)CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth,
                        FKSubscriptionTypeID = (long)CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff,
                        EffectiveDate = DateTime.Today.AddDays(days)
                    }.Save();

                var current = p[1, CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth, CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff];
                Assert.Equal(120.0, current.Price);
                Assert.Null(p[1, CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses, CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff]);
            }
        }

        [Theory]
        [InlineData(CSAASSubscriptionUnit.SubscriptionUnitEnum.eDay, 0, 0, 0, true)]
        [InlineData(CSAASSubscriptionUnit.SubscriptionUnitEnum.eDay, -1, 0, 0, false)]
        [InlineData(CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses, -30, 5, 4, true)]
        [InlineData(CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses, 30, 5, 5, false)]
        public void SubscriptionIsActiveUntilItsDateOrUsesRunOut(CSAASSubscriptionUnit.SubscriptionUnitEnum unit, int validToDays, long uses, long used, bool active)
        {
            var s = new CSAASSubscription { SubscriptionUnit = unit, ValidTo = DateTime.Today.AddDays(validToDays), ValidForUses = uses, UsageCount = used, Active = true };
            Assert.Equal(active, s.Active);
        }

        [Fact]
        public void UsingTheLastUseEndsTheSubscriptionAndIsLogged()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                var cust = new CSAASCustomer { CustomerCountryId = 1, CustomerTypeId = 1, CustomerLanguageId = 1, FirstName = "Ann" };
                cust.Save();
                var p = new CSAASProduct { Name = "Ledger pack", Active = true };
                p.Save();
                var s = new CSAASSubscription { FKCustomerID = cust.ID, FkProductId = p.ID, FKPaymentID = 0, FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eMakeUnhappyCustomerHappy, SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses, ValidForUses = 2, Active = true };
                s.Save();
                s.Use();
                Assert.True(s.Active);
                s.Use();
                Assert.False(s.Active);
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select count(*) from saas_subscription_usage where fk_subscription_id = " + s.ID)));
            }
        }

        [Fact]
        public void FreeTrialCountsOncePerCustomerAndProduct()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                var cust = new CSAASCustomer { CustomerCountryId = 1, CustomerTypeId = 1, CustomerLanguageId = 1, FirstName = "Ann" };
                cust.Save();
                var p = new CSAASProduct { Name = "Ledger pack", Active = true };
                p.Save();
                new CSAASProduct { Name = "Cube pack", Active = true }.Save();
                new CSAASSubscription
                {
                    FKCustomerID = cust.ID, FkProductId = p.ID, FKPaymentID = 0, IsFree = true, Active = false,
                    FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial
                }.Save();

                Assert.True(CSAASSubscriptionManager.DidCustomerHaveProductFreeTrialBefore(cust.ID, p.ID));
                Assert.False(CSAASSubscriptionManager.DidCustomerHaveProductFreeTrialBefore(cust.ID, p.ID + 1));
            }
        }

        [Fact]
        public void PaidSaleWritesItsPaymentAndSubscriptions()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                repo.Exec("insert into saas_paymentprocessor (id, name) values (1, 'Card gateway')");
                repo.Exec("insert into accesor (id, name) values (1, 'clerk')");
                var cust = new CSAASCustomer { CustomerCountryId = 1, CustomerTypeId = 1, CustomerLanguageId = 1, FirstName = "Ann" };
                cust.Save();
                var p = new CSAASProduct { Name = "Ledger pack", Active = true };
                p.Save();
                var sale = new CSAASSale { FKCustomerID = cust.ID, FKPurchaseMethodID = 1, TotalAmount = 300, SubscriptionType = CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff, SaleDate = DateTime.Today };
                sale.Save();
                foreach (var unit in new[] { CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth, CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses })
                    new CSAASSaleItem { FkSaleId = sale.ID, FkProductId = p.ID, SubscriptionUnit = unit, SaleUnits = 3, LinePrice = 150 }.Save();

                sale = new CSAASSale();
                Assert.True(sale.GetByID(Convert.ToInt64(repo.Scalar("select id from saas_sales"))));
                var ex = Assert.ThrowsAny<Exception>(() => sale.Pay("ref-1", 1, 10, CSAASPaymentMethod.PaymentMethodEnum.eCreditCard, 1, DateTime.Today, "gw"));
                Assert.Contains("doesn't match", ex.Message);

                sale.Pay("ref-1", 1, 300, CSAASPaymentMethod.PaymentMethodEnum.eCreditCard, 1, DateTime.Today, "gw");
                Assert.Equal(300.0, Convert.ToDouble(repo.Scalar("select pmt_amount from saas_payments where fk_sale_id = " + sale.ID)));
                Assert.Equal((long)CSAASSaleStatus.SaleStatusEnum.ePaid, Convert.ToInt64(repo.Scalar("select fk_sale_status_id from saas_sales where id = " + sale.ID)));
                Assert.Equal(3L, Convert.ToInt64(repo.Scalar("select valid_foruses from saas_customer_report_subs where fk_subscription_unit_id = 4")));
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select count(*) from saas_customer_report_subs where fk_sale_id = " + sale.ID)));
                Assert.Throws<Exception>(() => sale.Pay("ref-2", 1, 300, CSAASPaymentMethod.PaymentMethodEnum.eCreditCard, 1, DateTime.Today, "gw"));
            }
        }

        [Fact]
        public void SettingAReportsContainerLinksTheReportToIt()
        {
            using (var repo = new Repository())
            {
                repo.Exec("insert into container (id, name, connection_info_id) values (10, 'Ledger', 1), (20, 'Cube', 2)");
                repo.Exec("insert into report (id, name) values (5, 'Trial balance')");
                repo.Exec("insert into report_entity (report_id, entity_id, report_entity_type_id) values (5, 10, 1)");
                var report = new CSAASReport();
                Assert.True(report.GetByID(5));
                Assert.Equal(10L, report.ContainerID);

                report.ContainerID = 20;

                Assert.Equal(20L, report.ContainerID);
                Assert.Equal("Cube", repo.Scalar("select name from container where id = 20"));
                Assert.Equal("Ledger", repo.Scalar("select name from container where id = 10"));
            }
        }

        [Fact]
        public void ActivePackagesAreThoseOfTheCountryAsked()
        {
            using (var repo = new Repository())
            {
                Seed(repo);
                repo.Exec("insert into saas_country (id, name) values (2, 'Namibia')");
                repo.Exec("insert into saas_subscriptionpackage (id, name, fk_product_id, fk_country_id, fk_currency_id, b_active, is_free) values (1, 'Ledger ZA', 1, 1, 1, 1, 0), (2, 'Ledger NA', 1, 2, 1, 1, 0), (3, 'Old NA', 1, 2, 1, 0, 0)");

                var names = new System.Collections.Generic.List<string>();
                foreach (CSAASSubscriptionPackage package in CSAASSubscriptionManager.GetActiveSubscriptionPackageList(2))
                    names.Add(package.Name);
                Assert.Equal(new[] { "Ledger NA" }, names);
            }
        }
    }
}
