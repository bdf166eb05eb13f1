namespace RobotOM.Tests
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using Xunit;

    /// <summary>
    /// Late-bound callers reach each property of the host's interfaces through IDispatch by the
    /// DispId of the property or of its accessors, so an id written on a get or set must be the
    /// property's, and no two members of one interface may share an id.
    /// </summary>
    public class DispIdTests
    {
        static IEnumerable<System.Type> ComInterfaces() =>
            typeof(IRDimMembParamsBS59).Assembly.GetTypes().Where(t => t.IsInterface && t.IsImport);

        static int? DispIdOf(MemberInfo m) => m.GetCustomAttribute<DispIdAttribute>()?.Value;

        [Fact]
        public void AnAccessorsDispIdIsItsPropertys()
        {
            var wrong = new List<string>();
            foreach (var t in ComInterfaces())
                foreach (var p in t.GetProperties())
                    foreach (var a in p.GetAccessors())
                        if (DispIdOf(a) is int id && id != DispIdOf(p)) wrong.Add(t.Name + "." + a.Name);
            Assert.NotEmpty(ComInterfaces());
            Assert.Empty(wrong);
        }

        [Fact]
        public void NoTwoMembersOfAnInterfaceShareADispId()
        {
            foreach (var t in ComInterfaces())
            {
                var ids = t.GetProperties().Select(p => DispIdOf(p))
                    .Concat(t.GetMethods().Where(m => !m.IsSpecialName).Select(m => DispIdOf(m)));
                var repeated = ids.GroupBy(i => i).Where(g => g.Count() > 1).Select(g => g.Key);
                Assert.True(!repeated.Any(), t.Name + " repeats DispId " + string.Join(", ", repeated));
            }
        }
    }
}
