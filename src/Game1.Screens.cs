/*
 * Draws the person currently picked as the target during play, draws innocents on their way out,
 * and runs the per-frame input and timer steps plus drawing for the splash, title and
 * cover-carousel screens. Each screen pairs a Nav method, which reads the gamepad and advances
 * counters, with a Draw method, and screens change through FadeTo. Button handling relies on
 * shared latch flags (A_Pressed, Back_Pressed and others) that are cleared only when the button is
 * seen released, so a held button acts once. After the title's first phase, every screen reads
 * only the pad stored in Primary_Pad.
 */
#region Using Statements
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Storage;
#endregion
namespace RAID {
	public partial class Game1 : Game {
		/// <summary>
		/// Only the person whose index equals Target is drawn, and only while the roof cell at
		/// their Grid position is white. Sprites are rotated to face Person[0]'s position.
		/// </summary>
		private void Target_Person_Draw() {
			for (int i = 0; i < Person.Count; i++) {
				if (Person[i].Active) {
					if (Person[i].Type == person_type.Hostile && Roof[(int) Person[i].Grid.X, (int) Person[i].Grid.Y] == Color.White && !Person[i].Dead && i == Target) {
						// While Recoil is positive, the origin moves 5 pixels, which shifts the
						// hostile sprite along its own facing for a kick-back look.
						if (Person[i].Recoil > 0) spriteBatch.Draw(image_hostile[Person[i].Number, 0], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position + Center, Person[0].Position)), new Vector2(image_hostile[Person[i].Number, 0].Width / 2, image_hostile[Person[i].Number, 0].Height / 2 - 5), 1.0f, SpriteEffects.None, 0.0f);
						else spriteBatch.Draw(image_hostile[Person[i].Number, 0], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position + Center, Person[0].Position)), new Vector2(image_hostile[Person[i].Number, 0].Width / 2, image_hostile[Person[i].Number, 0].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
						// The muzzle flash sits Flash_Distance along the line toward Person[0].
						// Its alpha is Flash/Flash_Max scaled onto 0–255, so it fades as Flash
						// counts down.
						if (Person[i].Flash > 0) spriteBatch.Draw(image_flash, Person[i].Position + Center + MyMath.PointTo(Person[i].Position + Center, Person[0].Position) * Person[i].Flash_Distance, null, new Color((byte)255, (byte)255, (byte)255, (byte) MathHelper.Lerp(0, 255, Person[i].Flash / Person[i].Flash_Max)), Person[i].Flash_Rotation, new Vector2(image_flash.Width / 2, image_flash.Height / 2), 1.0f, SpriteEffects.None, 0.0f);
					}
					else if (Person[i].Type == person_type.Innocent && Roof[(int) Person[i].Grid.X, (int) Person[i].Grid.Y] == Color.White && i== Target) {
						// A killed bystander jitters by a small random offset while Lose_Counter
						// is above 120. Otherwise the dead sprite is drawn with a blood pool
						// placed Pool_Distance away at Rotation plus Pool_Angle degrees, and the
						// pool also moves with Shake.
						if (Person[i].Bystander_Killed) {
							if (Lose_Counter > 120) spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center + new Vector2(MyMath.GetRandomInteger(-1, 1), MyMath.GetRandomInteger(-1, 1)), null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
							else {
								spriteBatch.Draw(image_dead[Person[i].Number], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_dead[Person[i].Number].Width / 2, image_dead[Person[i].Number].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
								spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Pool_Angle)) * Person[i].Pool_Distance + Shake, null, new Color(64, 0, 0, 128), 0.0f, new Vector2(image_pool.Width / 2, image_pool.Height / 2), 1.0f, SpriteEffects.None, 0.0f);
							}
						}
						else {
							// A positive Time makes a living innocent jitter in place.
							if (Person[i].Time > 0) spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center + new Vector2(MyMath.GetRandomInteger(-1, 1), MyMath.GetRandomInteger(-1, 1)), null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
							else spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
						}
					}
				}
			}
		}
		/// <summary>
		/// Picks out innocents whose Target_Position exactly equals Front_Door and turns each one
		/// to face the door.
		/// </summary>
		private void Escaped_Person_Draw() {
			for (int i = 0; i < Person.Count; i++) {
				if (Person[i].Active && Person[i].Type == person_type.Innocent && Person[i].Target_Position == Front_Door) spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Front_Door)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1.0f, SpriteEffects.None, 0.0f);
			}
		}
		/// <summary>
		/// Splash_Counter keeps climbing, so the == tests make the sound play once on the first
		/// frame and the fade start once at frame 120.
		/// </summary>
		private void Splash_Nav() {
			Splash_Counter++;
			if (Splash_Counter == 1) MySoundBank.PlayCue("dalsaza");
			if (Splash_Counter == 120) FadeTo(state.Title);
		}
		private void Splash_Draw() {
			// The coin spins by Coin degrees behind the logo, both centred on a 1280x720 screen.
			spriteBatch.Draw(image_mirovia_coin, new Vector2(1280 / 2, 720 / 2), null, Color.White, MathHelper.ToRadians(Coin), new Vector2(image_mirovia_coin.Width / 2, image_mirovia_coin.Height / 2), 1.0f, SpriteEffects.None, 0.0f);
			spriteBatch.Draw(image_mirovia_logo, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0.0f, new Vector2(image_mirovia_logo.Width / 2, image_mirovia_logo.Height / 2), 1.0f, SpriteEffects.None, 0.0f);
		}
		/// <summary>
		/// Runs in two phases. While Press_Start is set, any pad can claim control. After that, the
		/// menu reads only Primary_Pad and only once sign-in and data loading are done and no save
		/// is pending.
		/// </summary>
		private void Title_Nav() {
			if (Press_Start) {
				// The Back latch clears only when all four pads have released Back. Without this,
				// the Back press that returned to this phase would exit the game at once.
				if (GamePad.GetState(PlayerIndex.One).Buttons.Back == ButtonState.Released && GamePad.GetState(PlayerIndex.Two).Buttons.Back == ButtonState.Released && GamePad.GetState(PlayerIndex.Three).Buttons.Back == ButtonState.Released && GamePad.GetState(PlayerIndex.Four).Buttons.Back == ButtonState.Released) Back_Pressed = false;
				if (!Back_Pressed) {
					// Pads are scanned from 0 to 3, and the first one pressing Start becomes
					// Primary_Pad. A pad pressing Back exits only if no earlier pad pressed Start.
					for (int i = 0; i < 4; i++) {
						Control = GamePad.GetState((PlayerIndex) i);
						if (Control.Buttons.Start == ButtonState.Pressed) {
							// With Uses_Data set, the flags are cleared so the menu stays hidden
							// until sign-in, storage selection and loading set them again. Without
							// it, the menu is allowed at once.
							if (Uses_Data) {
								Create_Set();
								Signed_In = false;
								DataLoaded = false;
								StorageDeviceSelected = false;
							}
							else {
								Signed_In = true;
								DataLoaded = true;
							}
							Menu_Selection = 0;						
							Press_Start = false;
							Primary_Pad = i;
							MySoundBank.PlayCue("click");
							break;
						}
						else if (Control.Buttons.Back == ButtonState.Pressed) Exit();
					}
				}
			}
			else if (Signed_In && DataLoaded && SaveGameRequested == 0) {
				Highscores_Init();
				Control = GamePad.GetState((PlayerIndex) Primary_Pad);
				if (Control.Buttons.A == ButtonState.Released) A_Pressed = false;
				if (Control.Buttons.B == ButtonState.Released) B_Pressed = false;
				if (Control.Buttons.X == ButtonState.Released) X_Pressed = false;
				if (Control.Buttons.Back == ButtonState.Released) Back_Pressed = false;
				if (Control.Buttons.LeftShoulder == ButtonState.Released) LB_Pressed = false;
				// Only one button is handled per frame, checked in the order B, A, X, Y,
				// LeftShoulder, Back. B toggles music by muting or restoring the volume category.
				if (Control.Buttons.B == ButtonState.Pressed) {
					if (!B_Pressed) {
						if (Music_Is_On) {
							Music_Is_On = false;
							Volume.SetVolume(0.0f);
						}
						else {
							Music_Is_On = true;
							Volume.SetVolume(1.0f);
						}
						MySoundBank.PlayCue("click");
						B_Pressed = true;
					}
				}
				else if (Control.Buttons.A == ButtonState.Pressed) {
					if (!A_Pressed) {
						// A and X both start play at the same speed and differ only in the
						// Hardcore flag. X also requires Hardcore_Unlocked. Each stopped cue is
						// replaced by a fresh one from the sound bank so it can play again later.
						Speed_Float = 75.0f;
						Hardcore = false;
						Music_Title.Stop(AudioStopOptions.Immediate);
						Music_Title = MySoundBank.GetCue("title");
						Chatter.Stop(AudioStopOptions.Immediate);
						Chatter = MySoundBank.GetCue("chatter");
						Chatter.Play();
						FadeTo(state.Play);
						MySoundBank.PlayCue("click");
						A_Pressed = true;
					}
				}
				else if (Control.Buttons.X == ButtonState.Pressed) {
					if (!X_Pressed && Hardcore_Unlocked) {
						Speed_Float = 75.0f;
						Hardcore = true;
						Music_Title.Stop(AudioStopOptions.Immediate);
						Music_Title = MySoundBank.GetCue("title");
						Chatter.Stop(AudioStopOptions.Immediate);
						Chatter = MySoundBank.GetCue("chatter");
						Chatter.Play();
						FadeTo(state.Play);
						MySoundBank.PlayCue("click");
						X_Pressed = true;
					}
				}
				else if (Control.Buttons.Y == ButtonState.Pressed) {
					FadeTo(state.MIROVIA);
					MySoundBank.PlayCue("click");
				}
				else if (Control.Buttons.LeftShoulder == ButtonState.Pressed) {
					if (!LB_Pressed) {
						// LeftShoulder does something only in trial mode. The marketplace opens
						// only for a profile signed in to LIVE with purchase rights. Otherwise a
						// message box names the player by pad number plus one.
						if (Guide.IsTrialMode) {
							if (Gamer.SignedInGamers[(PlayerIndex) Primary_Pad] != null && Gamer.SignedInGamers[(PlayerIndex) Primary_Pad].IsSignedInToLive && Gamer.SignedInGamers[(PlayerIndex) Primary_Pad].Privileges.AllowPurchaseContent) {
								MySoundBank.PlayCue("click");
								Guide.ShowMarketplace((PlayerIndex) Primary_Pad);
							}
							else Error_Call((PlayerIndex) Primary_Pad, "MESSAGE FOR PLAYER " + (Primary_Pad + 1).ToString(), "A signed in gamer profile is required to unlock the full game.  A LIVE profile is also required.  There are no profiles currently signed in, or the profile is not signed in to LIVE.", new List<string> {"Ok"}, MessageBoxIcon.Alert);
						}
						// The latch is set even outside trial mode, so holding the button does
						// nothing further.
						LB_Pressed = true;
					}
				}
				else if (Control.Buttons.Back == ButtonState.Pressed) {
					if (!Back_Pressed) {
						// Returns to the press-start phase. Setting Back_Pressed keeps that phase
						// from treating the same press as an exit.
						Press_Start = true;
						MySoundBank.PlayCue("click");
						Back_Pressed = true;
					}
				}
			}
			// Pulse feeds Math.Sin as radians and is wrapped at 360 to stay bounded. Flashing
			// cycles from 0 to Flashing_Max minus 1.
			Pulse += 0.1f;
			if (Pulse >= 360) Pulse -= 360;
			Flashing++;
			if (Flashing >= Flashing_Max) Flashing = 0;
		}
		private void Title_Draw() {
			spriteBatch.Draw(image_title, Vector2.Zero, Color.White);
			// The prompt's scale breathes between 0.70 and 0.80, following sin(Pulse)/20.
			if (Press_Start) spriteBatch.DrawString(Font, "PRESS START", new Vector2(128, 190), Color.Black, 0.0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.75f + (float) Math.Sin(Pulse) / 20, SpriteEffects.None, 0.0f);
			else if (Signed_In && DataLoaded && SaveGameRequested == 0) {
				if (Menu_Short) Draw_Main_Menu_Short();
				else Draw_Main_Menu_Long();
			}
			Highscores_Draw();
			// The Back icon's label matches what Back does in the current phase: it exits the
			// game, or it returns to the start prompt.
			spriteBatch.Draw(image_control_back, new Vector2(128, 648 - image_control_back.Height / 2), null, Color.White, 0.0f, new Vector2(0, image_control_back.Height / 2), 1.0f, SpriteEffects.None, 0.0f);
			if (Press_Start) spriteBatch.DrawString(Font, "EXIT", new Vector2(128 + image_control_back.Width + 5, 648 - image_control_back.Height / 2 + 2), Color.Black, 0.0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.75f, SpriteEffects.None, 0.0f);
			else spriteBatch.DrawString(Font, "NEW PROFILE", new Vector2(128 + image_control_back.Width + 5, 648 - image_control_back.Height / 2 + 2), Color.Black, 0.0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.75f, SpriteEffects.None, 0.0f);
		}
		/// <summary>
		/// Starts on the middle cover and splits 1152 pixels evenly between covers. Scale is that
		/// width as a fraction of the 1280-pixel screen. For example, 8 covers gives Image 4, Width
		/// 144 and Scale 0.1125.
		/// </summary>
		private void MIROVIA_Init() {
			MIROVIA.Image = image_covers.Length / 2;
			MIROVIA.Width = 1152 / image_covers.Length;
			MIROVIA.Scale = (float) MIROVIA.Width / 1280;
		}
		private void MIROVIA_Nav() {
			Control = GamePad.GetState((PlayerIndex) Primary_Pad);
			if (Control.Buttons.Back == ButtonState.Released) Back_Pressed = false;
			if (Control.Buttons.A == ButtonState.Released) MIROVIA.A_Pressed = false;
			if (Control.Buttons.B == ButtonState.Released) MIROVIA.B_Pressed = false;
			// During a slide, Move_Duration drops by the speed's magnitude each frame while
			// Move_Amount builds the drawn offset. The index changes only when Move_Duration lands
			// exactly on 0, so Duration_Max should be a multiple of both speeds. A negative speed
			// moves to the next cover and a positive speed to the previous one, wrapping at either
			// end.
			if (MIROVIA.Move_Duration > 0) {
				MIROVIA.Move_Duration -= Math.Abs(MIROVIA.Move_Speed);
				MIROVIA.Move_Amount += MIROVIA.Move_Speed;
				if (MIROVIA.Move_Duration == 0) {
					if (MIROVIA.Move_Speed < 0) {
						MIROVIA.Image++;
						if (MIROVIA.Image > image_covers.Length - 1) MIROVIA.Image = 0;
					}
					else {
						MIROVIA.Image--;
						if (MIROVIA.Image < 0) MIROVIA.Image = image_covers.Length - 1;
					}
					MIROVIA.Move_Amount = 0;
				}
			}
			else MIROVIA.Move_Amount = 0;
			// A slide starts only when the view is fully unzoomed and no slide is running. Left
			// gives a positive speed (previous cover) and Right a negative speed (next cover).
			if (Control.DPad.Left == ButtonState.Pressed) {
				if (MIROVIA.Zoom_Timer == 0 && MIROVIA.Move_Duration == 0) {
					MIROVIA.Move_Duration = MIROVIA.Duration_Max;
					MIROVIA.Move_Speed = MIROVIA.Speed_Dpad;
					MIROVIA.Move_Amount = 0;
					MySoundBank.PlayCue("nav");
				}
			}
			else if (Control.DPad.Right == ButtonState.Pressed) {
				if (MIROVIA.Zoom_Timer == 0 && MIROVIA.Move_Duration == 0) {
					MIROVIA.Move_Duration = MIROVIA.Duration_Max;
					MIROVIA.Move_Speed = -MIROVIA.Speed_Dpad;
					MIROVIA.Move_Amount = 0;
					MySoundBank.PlayCue("nav");
				}
			}
			else if (Control.ThumbSticks.Left.X != 0.0f) {
				if (MIROVIA.Zoom_Timer == 0 && MIROVIA.Move_Duration == 0) {
					if (Control.ThumbSticks.Left.X < 0.0f) {
						MIROVIA.Move_Duration = MIROVIA.Duration_Max;
						MIROVIA.Move_Speed = MIROVIA.Speed_LS;
						MIROVIA.Move_Amount = 0;
						MySoundBank.PlayCue("nav");
					}
					if (Control.ThumbSticks.Left.X > 0.0f) {
						MIROVIA.Move_Duration = MIROVIA.Duration_Max;
						MIROVIA.Move_Speed = -MIROVIA.Speed_LS;
						MIROVIA.Move_Amount = 0;
						MySoundBank.PlayCue("nav");
					}
				}
			}
			else if (Control.Buttons.Back == ButtonState.Pressed) {
				if (!Back_Pressed) {
					if (MIROVIA.Move_Duration == 0 && MIROVIA.Is_Zoomed) MIROVIA.Is_Zoomed = false;
					else if (MIROVIA.Zoom_Timer == 0) FadeTo(state.Title);
					MySoundBank.PlayCue("click");
					Back_Pressed = true;
				}
			}
			else if (Control.Buttons.A == ButtonState.Pressed) {
				// A toggles zoom, but only when no slide is running. Zooming in restarts
				// Zoom_Timer from 0.
				if (MIROVIA.Move_Duration == 0 && !MIROVIA.A_Pressed) {
					if (!MIROVIA.Is_Zoomed) {
						MIROVIA.Is_Zoomed = true;
						MIROVIA.Zoom_Timer = 0;
					}
					else MIROVIA.Is_Zoomed = false;
					MySoundBank.PlayCue("click");
					MIROVIA.A_Pressed = true;
				}
			}
			else if (Control.Buttons.B == ButtonState.Pressed) {
				if (!MIROVIA.B_Pressed) {
					if (MIROVIA.Move_Duration == 0 && MIROVIA.Is_Zoomed) MIROVIA.Is_Zoomed = false;
					else if (MIROVIA.Zoom_Timer == 0) FadeTo(state.Title);
					MySoundBank.PlayCue("click");
					MIROVIA.B_Pressed = true;
				}
			}
			// Zoom_Timer climbs toward Zoom_Timer_Max while zoomed and falls back to 0 otherwise.
			// Sliding and leaving the screen both wait for it to reach 0.
			if (MIROVIA.Is_Zoomed) {
				if (MIROVIA.Zoom_Timer < MIROVIA.Zoom_Timer_Max) MIROVIA.Zoom_Timer++;
			}
			else if (MIROVIA.Zoom_Timer > 0) MIROVIA.Zoom_Timer--;
		}
	}
}
