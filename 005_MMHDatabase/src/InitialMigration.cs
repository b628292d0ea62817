using Microsoft.EntityFrameworkCore;
using Microsoft.EntityFrameworkCore.Infrastructure;
using Microsoft.EntityFrameworkCore.Migrations;

namespace MMHDatabase
{
  /// <summary>
  /// The one migration: Database.Migrate() on a new file creates every table of MediaContext's
  /// model, using the create script EF Core generates from that model.
  /// </summary>
  [DbContext(typeof(MediaContext))]
  [Migration("00000000000000_Initial")]
  public class InitialMigration : Migration
  {
    protected override void Up(MigrationBuilder migrationBuilder)
    {
      using (var db = new MediaContext())
        migrationBuilder.Sql(db.Database.GenerateCreateScript());
    }
  }
}
