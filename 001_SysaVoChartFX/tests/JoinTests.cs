using System.Data;
using SysaVo.ChartFX;
using SysaVo.ChartFX.Base;
using Xunit;

namespace SysaVo.ChartFX.Tests
{
	[Collection("Chart licence")]
	public class JoinTests
	{
		[Fact]
		public void AColumnTypedNotUsedIsLeftOutAndAnUntypedOneKeepsItsInferredType()
		{
			DataTable t = new DataTable();
			t.Columns.Add("A", typeof(double));
			t.Columns.Add("B", typeof(double));
			t.Columns.Add("C", typeof(double));
			for (int i = 0; i < 3; i++)
				t.Rows.Add(i, 10.0 + i, 20.0 + i);
			using (Chart chart = CoreTests.NewChart())
			{
				// the program writes the types as numbers: -2 unused, 2 value
				chart.DataType[0] = (DataType) 2;
				chart.DataType[1] = (DataType) (-2);
				chart.DataSource = t;
				Assert.Equal(2, chart.NSeries);
				Assert.Equal(20.0, ((IDataArray) chart.abp.Values)[1, 0]);
			}
		}
	}
}
