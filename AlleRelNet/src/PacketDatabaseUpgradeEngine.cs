/*
 * Sets up an upgrade engine for one database by passing it to the base class and filling the
 * inherited versionChangesDict.
 */
using System;
using System.Collections.Generic;
using AlleRel.Database;

namespace AlleRel.Net
{
	public sealed class PacketDatabaseUpgradeEngine : DatabaseUpgradeEngine
	{
		readonly AnyDatabase db;

		public PacketDatabaseUpgradeEngine(AnyDatabase db)
			: base(db)
		{
			this.db = db;

			// Same keys and change types as the admin engine.
			versionChangesDict = new Dictionary<int, List<Type>>
										{
											{1, new List<Type> { typeof(AddDBVersionTable) }},
											{4589, new List<Type>
																	 {
																		 typeof(AddDBInfoTable)
																	 }}
										};
		}
	}
}
