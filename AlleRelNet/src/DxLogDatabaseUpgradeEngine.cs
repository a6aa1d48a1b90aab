/*
 * Sets up an upgrade engine for one database by passing it to the base class and filling the
 * inherited versionChangesDict with change types under integer keys.
 */
using System;
using System.Collections.Generic;
using AlleRel.Database;

namespace AlleRel.Net
{
	public sealed class DxLogDatabaseUpgradeEngine : DatabaseUpgradeEngine
	{
		readonly AnyDatabase db;

		public DxLogDatabaseUpgradeEngine(AnyDatabase db)
			: base(db)
		{
			this.db = db;

			// Unlike the admin and packet engines, each key here lists two change types.
			versionChangesDict = new Dictionary<int, List<Type>>
										{
											{1, new List<Type> {typeof (AddDBVersionTable), typeof(ChangeContestInstanceSoapBoxColumnLength)}},
											{4589, new List<Type>
																		 	{
																		 		typeof (AddDBInfoTable),
                                                                                typeof(FixIndex_ContesNRZoneBandTS)
																		 	}}
										};
		}
	}
}
