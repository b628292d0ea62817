/*
 * Defines the SQLite-backed Entity Framework Core model for the media library: MediaContext
 * exposes one table set per media kind, and the plain classes below are the rows it maps.
 * Constructing the context resolves the database file under the user's application-data folder.
 * OnConfiguring then opens SQLite at that path with no change tracking, and OnModelCreating makes
 * MediaSource keyless and converts DateOnly properties to text. Callers only need to create a
 * context; the constructor tries to make sure the folder exists before SQLite opens the file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.IO;
using System.Linq;

using Microsoft.EntityFrameworkCore;
using Microsoft.EntityFrameworkCore.Storage.ValueConversion;

namespace MMHDatabase
{
  internal class ccode
  {
    public ccode()
    { }
  }

  public class MediaContext : DbContext
  {
    public DbSet<MediaSource> MediaSources { get; set; }
    public DbSet<Movie> Movies { get; set; }
    public DbSet<TVSeries> TVSeriesList { get; set; }
    public DbSet<EpisodeFile> Episodes { get; set; }
    public DbSet<Album> Albums { get; set; }
    public DbSet<AlbumTrack> AlbumTracks { get; set; }
    public DbSet<MusicVideo> MusicVideos { get; set; }
    public DbSet<MusicVideoFile> MusicVideoFiles { get; set; }

    public string DbPath { get; }

    /// <summary>
    /// Creates the folder if it is missing. A failure is swallowed, so DbPath is still set and the
    /// problem only surfaces when SQLite tries to open the file.
    /// </summary>
    public MediaContext()
    {
      var folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
      var DBFolder = new DirectoryInfo(System.IO.Path.Join(folder, "Music Media Helper"));
      try
      {
        if (DBFolder.Exists == false)
        {
          DBFolder.Create();
        }
      }
      catch (Exception)
      {
        // Not much can be done, if the folder can't be created
      }

      DbPath = System.IO.Path.Join(folder, "Music Media Helper", "MMH9Media.db");
    }

    protected override void OnConfiguring(DbContextOptionsBuilder optionsBuilder)
    {
      // With NoTracking, queried entities are not tracked, so editing a queried row and calling
      // SaveChanges does nothing unless it is attached or updated first.
      optionsBuilder.UseSqlite($"Data Source={DbPath}")
          .UseQueryTrackingBehavior(QueryTrackingBehavior.NoTracking);
    }

    /// <summary>
    /// EF Core 3.1 has no [Keyless] attribute and no DateOnly mapping: MediaSource is made keyless
    /// here, and every DateOnly property is stored as "yyyy-MM-dd" text.
    /// </summary>
    protected override void OnModelCreating(ModelBuilder modelBuilder)
    {
      modelBuilder.Entity<MediaSource>().HasNoKey();
      // The converter writes DateOnly.ToString() and reads back with DateOnly.Parse, so both sides
      // use the current culture's date format.
      var dateOnly = new ValueConverter<DateOnly, string>(d => d.ToString(), s => DateOnly.Parse(s));
      // ToList takes a snapshot of the entity types. Reflection then finds every public DateOnly
      // property, such as Movie.MediaDate, and attaches the converter to it by name.
      foreach (var entityType in modelBuilder.Model.GetEntityTypes().ToList())
        foreach (var property in entityType.ClrType.GetProperties().Where(p => p.PropertyType == typeof(DateOnly)))
          modelBuilder.Entity(entityType.ClrType).Property(property.Name).HasConversion(dateOnly);
    }
  }

  /// <summary>
  /// Keyless row pairing a scanned folder with its media type. Being keyless, it can be queried but
  /// not tracked for inserts or updates.
  /// </summary>
  public class MediaSource
  {
    public string Folder { get; set; }
    public string MediaType { get; set; }
  }

  /// <summary>
  /// Not registered in MediaContext, so it is only an in-memory holder. LastDeepScan has no setter
  /// and nothing here assigns it, so it reads as DateTime.MinValue.
  /// </summary>
  public class MoviesDb
  {
    public List<Movie> Movies { get; } = new List<Movie>();
    public List<MediaSource> MediaSources { get; } = new List<MediaSource>();

    public DateTime LastDeepScan { get; }
  }

  public class Movie
  {
    /// <summary>
    /// Named MovieId, so EF Core's convention makes it the primary key. Runtime is nullable, while
    /// MediaDate and MediaSize map to required columns.
    /// </summary>
    public int MovieId { get; set; }
    public string MovieName { get; set; }
    public string Year { get; set; }
    public string Video { get; set; }
    public string Audio { get; set; }
    public string Genre { get; set; }
    public string Cast { get; set; }
    public string Directed { get; set; }
    public string IMDB { get; set; }
    public float? Runtime { get; set; }
    public string Plot { get; set; }
    public string NFOinfo { get; set; }
    public string Media { get; set; }
		public string FileName { get; set; }
		public string Folder { get; set; }
    public string Source { get; set; }
    public DateOnly MediaDate { get; set; }
    public int MediaSize { get; set; }
    public string Hash { get; set; }
    public string Poster { get; set; }
    public string PosterSize { get; set; }
    public string Fanart { get; set; }
    public string FanartSize { get; set; }
  }

  public class TVSeries
  {
    public int TVSeriesId { get; set; }
    public string TVSeriesName { get; set; }
    public int FolderKey { get; set; }
    public int Episodes { get; set; }
    public string EpisodesAsText { get; set; }
    public float? Runtime { get; set; }
    public string Genre { get; set; }
    public string Cast { get; set; }
    public string IMDB { get; set; }
    public string Plot { get; set; }
    public string NFOinfo { get; set; }
    public string Media { get; set; }
    public string Video { get; set; }
    public string Audio { get; set; }
    public string Folder { get; set; }
    public string Source { get; set; }
    public DateOnly MediaDate { get; set; }
    public int MediaSize { get; set; }
    public string Hash { get; set; }
    public string Poster { get; set; }
    public string PosterSize { get; set; }
    public string Fanart { get; set; }
    public string FanartSize { get; set; }
  }

  public class EpisodeFile
  {
    public int EpisodeFileId { get; set; }
    /// <summary>
    /// Holds the owning series' TVSeriesId as a plain int; no relationship between the two tables
    /// is configured here.
    /// </summary>
    public int TVSeriesId { get; set; }
    public string FileName { get; set; }
    public string Title { get; set; }
    public int? EpisodeNo { get; set; }
    public string Season { get; set; }
    public float? Runtime { get; set; }
    public string IMDB { get; set; }
    public string Plot { get; set; }
    public string Cast { get; set; }
    public string Directed { get; set; }
    public string Aired { get; set; }
    public string NFOinfo { get; set; }
    public string VideoCodec { get; set; }
    public string AudioCodec { get; set; }
    public DateOnly MediaDate { get; set; }
  }

	public class MusicVideoFile
	{
		public int MusicVideoFileId { get; set; } 
		/// <summary>
		/// Like EpisodeFile.TVSeriesId, a plain int naming a MusicVideo row, with no relationship
		/// configured in this context.
		/// </summary>
		public int MusicVideoId { get; set; }
		public string FileName { get; set; }
		public string Title { get; set; }
		public float? Runtime { get; set; }
		public string VideoCodec { get; set; }
		public string AudioCodec { get; set; }
		public DateOnly MediaDate { get; set; }
	}
}
