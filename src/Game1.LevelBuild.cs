/*
 * Builds the current level from two images: the first becomes Grid, with one pixel per cell, and
 * the second becomes Roof. Pixel colours in the first image also mark spawns, where bright red
 * with low blue means a hostile and pure blue means an innocent. In normal mode persons appear at
 * those markers. In Hardcore mode a random number of persons is scattered over cells with full red
 * and green instead. In both modes each marker cell is repainted with a neighbouring cell's
 * colour, and door, window and swat placement run last.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

namespace RAID
{
  /// <summary>
  /// This is the main type for your game
  /// </summary>
  public partial class Game1 : Game
  {
    private void Level_Build()
    {
      Texture2D image_map = image_levels[Level, 0];
      // Centres the map on screen point (640, 360); e.g. a 40-pixel-wide map with Grid_Size 16
      // starts at x = 640 − 320 = 320.
      Building_Position = new Vector2(640 - image_map.Width * Grid_Size / 2, 360 - image_map.Height * Grid_Size / 2);

      Color[] colors = new Color[image_map.Width * image_map.Height];
      // GetData fills the array row by row, so pixel (x, y) sits at x + y * Width, the index used
      // throughout.
      image_map.GetData(colors);
      Grid = new Color[image_map.Width, image_map.Height];
      for (int x = 0; x < image_map.Width; x++)
      {
        for (int y = 0; y < image_map.Height; y++)
        {
          // The scan runs column by column, so the last matching pixel decides Wall. Pure-blue
          // markers also have zero red and green and set Wall to 255.
          if (colors[x + y * image_map.Width].R == 0 && colors[x + y * image_map.Width].G == 0) Wall = colors[x + y * image_map.Width].B;
          Grid[x, y] = colors[x + y * image_map.Width];
        }
      }

      if (Hardcore)
      {
        int floor_cells = 0;
        for (int x = 0; x < image_map.Width; x++)
        {
          for (int y = 0; y < image_map.Height; y++)
          {
            if (colors[x + y * image_map.Width].R == 255 && colors[x + y * image_map.Width].G == 255 && colors[x + y * image_map.Width].B != 255) floor_cells += 1;
          }
        }

        // floor_cells counts cells with full red and green but not full blue. The person count is
        // drawn from floor_cells/32 to floor_cells/16, e.g. 320 such cells gives 10 to 20.
        int number = MyMath.GetRandomInteger(floor_cells / 16 / 2, floor_cells / 16);
        // Below 32 counted cells the lower bound is 0, so forcing 1 guarantees at least one
        // person.
        if (number == 0) number = 1;
        for (int i = 0; i < number; i++)
        {
          // Create the persons
          bool success;
          int x, y;
          // Draws cells from 1 up to Width − 2 and Height − 2 until one has full red and green, is
          // not full blue, and holds no existing person, so no two persons share a cell.
          do
          {
            success = true;

            x = MyMath.GetRandomInteger(1, image_map.Width - 2);
            y = MyMath.GetRandomInteger(1, image_map.Height - 2);

            if (colors[x + y * image_map.Width].R != 255 || colors[x + y * image_map.Width].G != 255 || colors[x + y * image_map.Width].B == 255) success = false;

            for (int n = 0; n < Person.Count; n++)
            {
              if (Person[n].Grid == new Vector2(x, y))
              {
                success = false;
                break;
              }
            }
          } while (!success);

          // Hardcore ignores marker blue values: innocents get the fixed 1 and 60, and hostiles
          // get a random 1–2 and Speed.
          if (MyMath.GetRandomInteger(0, 2) == 0) Person.Add(new person(person_type.Innocent, Grid_To_Screen(new Vector2(x, y)), new Vector2(x, y), 1, 60));
          else Person.Add(new person(person_type.Hostile, Grid_To_Screen(new Vector2(x, y)), new Vector2(x, y), MyMath.GetRandomInteger(1, 2), Speed));
        }

        // Finish the tile map creation
        for (int x = 0; x < image_map.Width; x++)
        {
          for (int y = 0; y < image_map.Height; y++)
          {
            // Markers spawn nothing here but are still repainted. Up, down, left and right are
            // tested in that order, and later matches overwrite earlier ones, so the right
            // neighbour wins. Tests read the original colors, and neighbours are read at ±1
            // unchecked, so markers must lie off the image border.
            if (colors[x + y * image_map.Width].R == 255 && colors[x + y * image_map.Width].G == 0 && colors[x + y * image_map.Width].B < 128)
            {
              if (colors[x + (y - 1) * image_map.Width].R == 255 && colors[x + (y - 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y - 1];
              if (colors[x + (y + 1) * image_map.Width].R == 255 && colors[x + (y + 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y + 1];
              if (colors[x - 1 + y * image_map.Width].R == 255 && colors[x - 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x - 1, y];
              if (colors[x + 1 + y * image_map.Width].R == 255 && colors[x + 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x + 1, y];
            }

            // Color equality includes alpha, so only opaque (0, 0, 255) counts as an innocent
            // marker.
            if (colors[x + y * image_map.Width] == Color.Blue)
            {
              if (colors[x + (y - 1) * image_map.Width].R == 255 && colors[x + (y - 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y - 1];
              if (colors[x + (y + 1) * image_map.Width].R == 255 && colors[x + (y + 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y + 1];
              if (colors[x - 1 + y * image_map.Width].R == 255 && colors[x - 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x - 1, y];
              if (colors[x + 1 + y * image_map.Width].R == 255 && colors[x + 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x + 1, y];
            }
          }
        }
      }
      else
      {
        for (int x = 0; x < image_map.Width; x++)
        {
          for (int y = 0; y < image_map.Height; y++)
          {
            if (colors[x + y * image_map.Width].R == 255 && colors[x + y * image_map.Width].G == 0 && colors[x + y * image_map.Width].B < 128)
            {
              // The marker's blue doubles as the hostile's numeric argument; e.g. pixel (255, 0,
              // 2) passes 2. Red pixels with blue of 128 or more spawn nothing.
              Person.Add(new person(person_type.Hostile, Grid_To_Screen(new Vector2(x, y)), new Vector2(x, y), colors[x + y * image_map.Width].B, Speed));
              if (colors[x + (y - 1) * image_map.Width].R == 255 && colors[x + (y - 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y - 1];
              if (colors[x + (y + 1) * image_map.Width].R == 255 && colors[x + (y + 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y + 1];
              if (colors[x - 1 + y * image_map.Width].R == 255 && colors[x - 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x - 1, y];
              if (colors[x + 1 + y * image_map.Width].R == 255 && colors[x + 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x + 1, y];
            }

            if (colors[x + y * image_map.Width] == Color.Blue)
            {
              // Innocents use the same fixed arguments as in Hardcore.
              Person.Add(new person(person_type.Innocent, Grid_To_Screen(new Vector2(x, y)), new Vector2(x, y), 1, 60));
              if (colors[x + (y - 1) * image_map.Width].R == 255 && colors[x + (y - 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y - 1];
              if (colors[x + (y + 1) * image_map.Width].R == 255 && colors[x + (y + 1) * image_map.Width].G == 255) Grid[x, y] = Grid[x, y + 1];
              if (colors[x - 1 + y * image_map.Width].R == 255 && colors[x - 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x - 1, y];
              if (colors[x + 1 + y * image_map.Width].R == 255 && colors[x + 1 + y * image_map.Width].G == 255) Grid[x, y] = Grid[x + 1, y];
            }
          }
        }
      }

      image_map = image_levels[Level, 1];
      colors = new Color[image_map.Width * image_map.Height];
      image_map.GetData(colors);
      // Roof takes the second image's own size, which nothing here checks against Grid.
      Roof = new Color[image_map.Width, image_map.Height];
      for (int x = 0; x < image_map.Width; x++)
      {
        for (int y = 0; y < image_map.Height; y++)
        {
          Roof[x, y] = colors[x + y * image_map.Width];
        }
      }

      // Runs only after Grid, Roof and Person are complete for this level.
      Find_Doors();
      Find_Windows();
      Place_Swat();
    }
  }
}
