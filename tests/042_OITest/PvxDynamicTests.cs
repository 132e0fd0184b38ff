using System.Dynamic;
using System.Reflection;
using Xunit;

namespace OITest.Tests
{
    public class PvxDynamicTests
    {
        // Keeps the C# binder of a late-bound call, as PvxDynamic receives it.
        class Capture : DynamicObject
        {
            public InvokeMemberBinder Binder;
            public override bool TryInvokeMember(InvokeMemberBinder binder, object[] args, out object result)
            {
                Binder = binder;
                result = 1;
                return true;
            }
        }

        [Fact]
        public void ByRefArgumentsAreMarked()
        {
            var capture = new Capture();
            dynamic d = capture;
            string value = "";
            int count;
            d.nGetValue("CompanyCode$", ref value, out count);
            ParameterModifier m = PvxDynamicBinder.GetParameterModifiers(capture.Binder)[0];
            Assert.True(m[1]);
            Assert.True(m[2]);

            d.nLogon();
            Assert.Null(PvxDynamicBinder.GetParameterModifiers(capture.Binder));
        }

        [Fact]
        public void FailureNamesTheMember()
        {
            dynamic obj = new PvxDynamic(typeof(Capture));
            var ex = Assert.Throws<PvxDynamicException>(() => obj.nSetCompany("ABC"));
            Assert.Equal("nSetCompany", ex.MemberName);
            Assert.Throws<PvxDynamicException>(() => new PvxDynamic(new Capture()));
        }
    }
}
