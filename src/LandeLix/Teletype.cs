/*
 * Draws text from a bitmap font sheet into a SpriteBatch supplied by the caller. Each string is
 * uppercased and trimmed, and each character is mapped by GetCharacter to a cell in a 16-pixel
 * grid on the sheet. Each glyph is drawn 14 units wide (squeezing the 16-pixel cell) and 16 units
 * high, scaled by size, then passed through ResolutionHelper.virtualRectTile. Calls must happen
 * between the batch's Begin and End. The transp flag picks the second texture, and the
 * three-argument constructor uses one texture for both.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Content;
using IxreNix;

namespace LandeLix
{
	// Usar Alphabet2 para fundo transparente (V) E BLACK
	public class Teletype
	{
		/// <summary>
		/// Owned by the caller; Teletype never begins or ends it.
		/// </summary>
		SpriteBatch spriteBatch;
		Game game;

		/// <summary>
		/// spriteSolid is used by the two-argument DrawString and whenever transp is false.
		/// </summary>
		Texture2D spriteSolid, spriteTransparent;

		public Teletype(Game game, SpriteBatch spriteBatch)
		{
			this.game=game;
			this.spriteBatch=spriteBatch;
			spriteSolid=TextureHelper.GeraTextura(@"Content/Interface/alphabet.png");
			spriteTransparent = TextureHelper.GeraTextura(@"Content/Interface/alphabet2.png");
			
		}

		public Teletype(Game game, SpriteBatch spriteBatch,Texture2D sprite)
		{
			this.game = game;
			this.spriteBatch = spriteBatch;
			spriteSolid = spriteTransparent = sprite;
		}

		/// <summary>
		/// Scales the grid position by 16 and always uses the solid sheet at size 1 with a white
		/// tint. For example, "hp 5" at (1,1) puts the glyphs at x 16, 30, 44, 58 and y 16.
		/// </summary>
		public void DrawString(string content, Vector2 position)
		{
			position = new Vector2(position.X * 16, position.Y *16);
			// ToUpper lets lowercase letters find their glyphs, and Trim drops leading and
			// trailing whitespace before layout.
			content = content.ToUpper().Trim();

			for (int i = 0; i < content.Length; i++)
			{
				Pair<int, int> pair = GetCharacter(content[i]);

				spriteBatch.Draw(spriteSolid,
					ResolutionHelper.virtualRectTile(new Rectangle((int)position.X + i * 14, (int)position.Y, 14, 16)), 
					new Rectangle(pair.X * 16, pair.Y * 16, 16, 16), Color.White);

			}
		}

		/// <summary>
		/// Converts grid units to pixels and hands off to the sized DrawString.
		/// </summary>
		public void DrawStringGrid(string content,Vector2 position,int size,eMSXColor color=eMSXColor.white,bool transp=false)
		{
			position = new Vector2(position.X * 16, position.Y*16);
			DrawString(content, position,size,color,transp);
		}

		/// <summary>
		/// position is already in pixels here. A size of 2 gives a 28-unit advance and 28x32
		/// glyphs, tinted by ColorHelper.SetColor.
		/// </summary>
		public void DrawString(string content, Vector2 position, int size, eMSXColor color, bool transp=false)
		{
			content = content.ToUpper().Trim();
			Texture2D sprite = transp ? spriteTransparent : spriteSolid;
			for (int i = 0; i < content.Length; i++)
			{
				Pair<int, int> pair = GetCharacter(content[i]);

				spriteBatch.Draw(sprite,
					ResolutionHelper.virtualRectTile(new Rectangle((int)position.X+i*14*size, (int)position.Y, 14*size, 16*size)), 
					new Rectangle(pair.X * 16, pair.Y * 16, 16, 16), ColorHelper.SetColor(color));
					

			}
		}


		/// <summary>
		/// Row 0 holds A to N, row 1 holds O to Z and the space at column 13, and row 2 holds the
		/// digits and + , - /. Any other character uses the same cell as a space.
		/// </summary>
		private Pair<int, int> GetCharacter(char v)
		{
			switch (v)
			{
				case 'A':
					return new Pair<int, int>(0, 0);
				case 'B':
					return new Pair<int, int>(1, 0);
				case 'C':
					return new Pair<int, int>(2, 0);
				case 'D':
					return new Pair<int, int>(3, 0);
				case 'E':
					return new Pair<int, int>(4, 0);
				case 'F':
					return new Pair<int, int>(5, 0);
				case 'G':
					return new Pair<int, int>(6, 0);
				case 'H':
					return new Pair<int, int>(7, 0);
				case 'I':
					return new Pair<int, int>(8, 0);
				case 'J':
					return new Pair<int, int>(9, 0);
				case 'K':
					return new Pair<int, int>(10, 0);
				case 'L':
					return new Pair<int, int>(11, 0);
				case 'M':
					return new Pair<int, int>(12, 0);
				case 'N':
					return new Pair<int, int>(13, 0);
				case 'O':
					return new Pair<int, int>(0, 1);
				case 'P':
					return new Pair<int, int>(1, 1);
				case 'Q':
					return new Pair<int, int>(2, 1);
				case 'R':
					return new Pair<int, int>(3, 1);
				case 'S':
					return new Pair<int, int>(4, 1);
				case 'T':
					return new Pair<int, int>(5, 1);
				case 'U':
					return new Pair<int, int>(6, 1);
				case 'V':
					return new Pair<int, int>(7, 1);
				case 'W':
					return new Pair<int, int>(8, 1);
				case 'X':
					return new Pair<int, int>(9, 1);
				case 'Y':
					return new Pair<int, int>(10, 1);
				case 'Z':
					return new Pair<int, int>(11, 1);
				case ' ':
					return new Pair<int, int>(13, 1);
				case '0':
					return new Pair<int, int>(0, 2);
				case '1':
					return new Pair<int, int>(1, 2);
				case '2':
					return new Pair<int, int>(2, 2);
				case '3':
					return new Pair<int, int>(3, 2);
				case '4':
					return new Pair<int, int>(4, 2);
				case '5':
					return new Pair<int, int>(5, 2);
				case '6':
					return new Pair<int, int>(6, 2);
				case '7':
					return new Pair<int, int>(7, 2);
				case '8':
					return new Pair<int, int>(8, 2);
				case '9':
					return new Pair<int, int>(9, 2);
				case '+':
					return new Pair<int, int>(10, 2);
				case ',':
					return new Pair<int, int>(11, 2);
				case '-':
					return new Pair<int, int>(12, 2);
				case '/':
					return new Pair<int, int>(13, 2);
				default:
					return new Pair<int, int>(13, 1);
			}
		}

	}
}
