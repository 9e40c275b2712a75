using System;
using VALRIVIA.Framework.Attribute;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class ValueAttributeTests
	{
		private enum ObjectType { AI = 0, BO = 4 }

		[Flags]
		private enum Group
		{
			[Value(null)] None = 0,
			[Value("truncate_setting")] Setting = 1,
			[Value(ObjectType.BO)] Schedule = 2,
			[Value(12)] Log = 4,
			Plain = 8,
			[Value] Empty = 16
		}

		[Fact]
		public void ReturnsTheStoredValueOfTheEnumMember()
		{
			Assert.Equal("truncate_setting", ValueAttribute.GetValueAttribute(Group.Setting));
			Assert.Equal(ObjectType.BO, (ObjectType)ValueAttribute.GetValueAttribute(Group.Schedule));
			Assert.Equal(12, Convert.ToInt32(ValueAttribute.GetValueAttribute(Group.Log)));
		}

		[Fact]
		public void ReturnsNullWithoutAValue()
		{
			Assert.Null(ValueAttribute.GetValueAttribute(Group.None));
			Assert.Null(ValueAttribute.GetValueAttribute(Group.Empty));
			Assert.Null(ValueAttribute.GetValueAttribute(Group.Plain));
			// A combination of flags names no single member.
			Assert.Null(ValueAttribute.GetValueAttribute(Group.Setting | Group.Log));
		}
	}
}
