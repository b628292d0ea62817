using System;

namespace MMHDatabase
{
  /// <summary>
  /// One album folder; its tracks are AlbumTracks rows with this AlbumId.
  /// </summary>
  public class Album
  {
    public int AlbumId { get; set; }
    public string AlbumName { get; set; }
    public string Artist { get; set; }
    public string Year { get; set; }
    public string Genre { get; set; }
    public string Comment { get; set; }
    public string DR { get; set; }
    public float Duration { get; set; }
    public int Tracks { get; set; }
    public string TracksAsText { get; set; }
    public string Video { get; set; }
    public string Audio { get; set; }
    public string Media { get; set; }
    public string Folder { get; set; }
    public string Source { get; set; }
    public DateOnly MediaDate { get; set; }
    public int MediaSize { get; set; }
    public string Hash { get; set; }
    public string Poster { get; set; }
    public string PosterSize { get; set; }
  }

  public class AlbumTrack
  {
    public int AlbumTrackId { get; set; }
    /// <summary>
    /// Plain int like the other child tables: no navigation property, so no enforced relationship.
    /// </summary>
    public int AlbumId { get; set; }
    public string FileName { get; set; }
    public string Title { get; set; }
    public string Artist { get; set; }
    public string Album { get; set; }
    public float Duration { get; set; }
    public string Codec { get; set; }
    public string Bitrate { get; set; }
    public DateOnly MediaDate { get; set; }
  }

  /// <summary>
  /// One music-video folder; its files are MusicVideoFiles rows with this MusicVideoId.
  /// </summary>
  public class MusicVideo
  {
    public int MusicVideoId { get; set; }
    public int FolderKey { get; set; }
    public string Artist { get; set; }
    public string AlbumName { get; set; }
    public string Year { get; set; }
    public string Genre { get; set; }
    public int Tracks { get; set; }
    public string TracksAsText { get; set; }
    public float? Runtime { get; set; }
    public string Video { get; set; }
    public string Audio { get; set; }
    public string Media { get; set; }
    public string Folder { get; set; }
    public string Source { get; set; }
    public DateOnly MediaDate { get; set; }
    public int MediaSize { get; set; }
    public string Hash { get; set; }
    public string Poster { get; set; }
    public string PosterSize { get; set; }
  }
}
