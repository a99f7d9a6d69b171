/*
 * Slows the whole game to a fifth of normal time when Q is pressed, while every fixed step
 * rewrites the local player's ragdoll velocities, divided by the time scale, so that body moves at
 * real-time speed. Update handles input, finding the player, periodic rescans of actors, lights
 * and materials, and the fade values; FixedUpdate handles running, jumping, wall runs and
 * throwing; LateUpdate handles FOV, the post-processing volume and limb trails. The shared values
 * grayFade and runBlend drive the grayscale, volume, FOV and trails together. Original colours are
 * always recorded before they are first changed, so RestoreGray can write them back.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using UnityEngine;
using UnityEngine.Rendering;
using UnityEngine.Rendering.Universal;
using MelonLoader;
using Il2CppInterop.Runtime;
using Il2CppInterop.Runtime.InteropTypes;
using Il2CppInterop.Runtime.InteropTypes.Arrays;
using Il2CppFemur;

namespace FlashMod
{
    /// <summary>
    /// Fields persist across scene loads. ResetAll drops scene-bound references, but the volume and
    /// trail objects are kept and reused because they are marked DontDestroyOnLoad.
    /// </summary>
    public class Flash : MelonMod
    {
        // ---------- feel knobs ----------
        // slow the world down a lot so YOU get enough real time to do stuff
        const float slowMoScale = 0.20f;

        // real time run speed, m/s
        const float realTimeRunSpeed = 5.5f;

        // run speed multiplier while holding something
        const float grabSpeedFactor = 0.90f;

        // throwing something
        const float throwSpeed = 9f;      // horizontal m/s along your run direction
        /// <summary>
        /// After division by the time scale, a throw adds 45 units/s along the run direction and 15
        /// units/s upward to the held body.
        /// </summary>
        const float throwLift = 3f;       // plus this much upward, otherwise it hits the floor

        // grayscale / slowdown transition speed, per second
        const float fadeSpeed = 2.5f;

        // how quickly a body pose eases from its current angle to the run pose
        const float alignGain = 12f;      // bigger is snappier

        // how quickly you reach full speed after pressing a direction
        const float accelTime = 7f;       // real time constant, 7 means about 0.15s to top speed

        // body limb physics
        const float limbSpinDamp = 0.97f;    // per fixed step angular velocity multiplier, 1 means untouched
        /// <summary>
        /// Divided by the time scale in DampLimbs, so at 0.2 the actual cap is 100 rad/s of
        /// game-time spin.
        /// </summary>
        const float limbMaxSpin  = 20f;      // cap on any limb's spin rate, rad/s

        const float limbPull     = 0.80f;

        // ---------- wall running ----------
        // touch a wall while moving and you run up it like Naruto
        const float wallRunTime = 1.8f;      // max seconds of climbing per wall
        /// <summary>
        /// Becomes 22.5 units/s of game-time upward velocity at the 0.2 scale.
        /// </summary>
        const float wallClimbSpeed = 4.5f;   // vertical m/s while climbing
        /// <summary>
        /// Measured from the chest, or from the hips if there is no chest, along the run direction.
        /// </summary>
        const float wallCheckDist = 1.1f;    // how far to look for a wall ahead

        // ---------- grayscale ----------
        const float grayLight      = 0.4f;   // overall brightness, lower is darker

        // fade multipliers on top of the luminance value
        const float grayAmbient    = 0.16f;  // scene ambient, this one sets the night level
        /// <summary>
        /// Multiplies the luminance of each recorded material colour, so the fully faded colour is
        /// 70% of its gray value.
        /// </summary>
        const float grayMat        = 0.7f;   // scene materials
        /// <summary>
        /// Used for other players only; the local player's skin is reset to its original colour
        /// instead.
        /// </summary>
        const float grayEnemy      = 0.75f;  // character skins from BodyHandeler

        // emissive materials keep this much glow so they read as lit objects in the dark
        const float emissionLift   = 0.03f;

        // post processing while the mode is on
        const float chromaBase     = 0.55f;  // colour fringing at walk
        /// <summary>
        /// UpdateVolume lerps between chromaBase and this value by runBlend, then clamps the result
        /// to 0..1.
        /// </summary>
        const float chromaRun      = 1.00f;  // at run
        /// <summary>
        /// Also the starting intensity written when the volume is built.
        /// </summary>
        const float bloomBase      = 0.8f;   // bloom at walk
        const float bloomRun       = 1.6f;   // bloom galore when running
        /// <summary>
        /// Only pixels brighter than this bloom. The trail core colour has channels of 4 and 3.4,
        /// so it always passes.
        /// </summary>
        const float bloomThreshold = 1.5f;
        const float bloomScatter   = 0.6f;   // soft glow spread
        /// <summary>
        /// Multiplies warpBlend before the lens values are computed, and the product is clamped to
        /// 0..1.
        /// </summary>
        const float warpStrength   = 1.0f;   // screen edge distortion mix (0-1)
        /// <summary>
        /// UpdateWarpBlend maps the distance to the nearest other player linearly from 0 at this
        /// radius to 1 at warpFarRadius.
        /// </summary>
        const float warpNearRadius = 4f;     // no warp at or closer than this
        const float warpFarRadius  = 9f;     // full warp at or farther than this
        /// <summary>
        /// At 0.5 per second, going from no warp to full warp takes 2 s of real time.
        /// </summary>
        const float warpFadeSpeed  = 0.5f;   // mix change per second (~2s in/out)
        /// <summary>
        /// Thickness of the newest segment; older segments taper down to 30% of this.
        /// </summary>
        const float trailThickness = 0.07f;  // world unit core cube thickness
        /// <summary>
        /// The halo cube is this many times the core thickness, so 0.07 * 4.5 = 0.315 world units.
        /// </summary>
        const float haloScale      = 4.5f;

        // virtual key that must be held to start a wall run, 0 = none
        static readonly int wallRunKey = 0;
        /// <summary>
        /// When false, BuildVfx returns at once and UpdateVfx keeps the trails hidden.
        /// </summary>
        static readonly bool useTrails = true;

        // ---------- runtime ----------
        bool active;
        /// <summary>
        /// Previous key states, so that only a press edge (up to down) toggles or requests a jump,
        /// not a held key.
        /// </summary>
        bool qWas, spaceWas;
        /// <summary>
        /// Starting far in the past lets the first jump and the runGround timing checks pass right
        /// away.
        /// </summary>
        float lastJump = -10f;
        /// <summary>
        /// The physics step to put back on deactivate. Toggle captures it only when time is running
        /// at normal speed.
        /// </summary>
        float origFixed = 0.02f;
        /// <summary>
        /// Resampled from the camera whenever the fade and run blends are both at zero, so
        /// narrowing never stacks on itself.
        /// </summary>
        float baseFov = 60f;

        /// <summary>
        /// Both run from 0 to 1 in real time. grayFade follows active at 2.5 per second and
        /// runBlend follows running at 4 per second.
        /// </summary>
        float grayFade, runBlend;

        // movement state
        bool hasInput;
        Vector3 moveDir;   // world direction the player is running at full speed
        /// <summary>
        /// 0..1 ramp toward full run speed. It drops to 0 at once when input stops.
        /// </summary>
        float speedRamp;
        /// <summary>
        /// Unscaled time until which a space press still counts as a jump request.
        /// </summary>
        float jumpUntil;

        // body
        Actor me;
        /// <summary>
        /// Rigidbodies of the adopted player. Rebuilt on every adoption and used by all the body
        /// control code.
        /// </summary>
        Parts P;
        /// <summary>
        /// The actor whose groundSpeed was multiplied, so RestoreBoost writes origGround back to
        /// the same actor.
        /// </summary>
        Actor boosted;
        float origGround;
        /// <summary>
        /// Skin colour of the local player at adoption. It is written back on every skin refresh so
        /// the player never grays.
        /// </summary>
        Color playerOrig;

        // grab and throw
        bool holding;
        /// <summary>
        /// Real seconds left in the post-input braking window.
        /// </summary>
        float stopTimer;
        /// <summary>
        /// Body currently attached to one of the player's grab joints. When it becomes null while
        /// moving, a throw is triggered.
        /// </summary>
        Rigidbody heldRb;
        Actor heldActor;
        /// <summary>
        /// Last connected body seen on each grab joint, used only to detect a change and log it
        /// once.
        /// </summary>
        Rigidbody lastLeftConn, lastRightConn;

        // standing height, measured while grounded, used to squeeze the limbs
        float standHeight;
        /// <summary>
        /// Stride phase in radians. It advances by real time in both the ground and wall gaits.
        /// </summary>
        float runPhase;

        // wall running
        bool wallRunning;
        Vector3 wallN;          // outward wall normal, flattened to horizontal
        /// <summary>
        /// Unscaled time the current wall run began. It limits the run length and the grace window
        /// for losing the wall.
        /// </summary>
        float wallStart;
        /// <summary>
        /// No new wall run may start before this unscaled time.
        /// </summary>
        float wallLockUntil;
        /// <summary>
        /// Set after a wall run times out, so the player must touch ground before another run can
        /// start.
        /// </summary>
        bool wallNeedGround;

        // our own ground check, because the game's flag goes false around jump time
        float lastGroundT;
        /// <summary>
        /// Throttles the diagnostic run log to once every 2 s.
        /// </summary>
        float nextRunLog;

        /// <summary>
        /// Counts from the last FindLocal call, printed when no local player is found.
        /// </summary>
        int dbgLocal, dbgAll;

        /// <summary>
        /// Unscaled times before which the matching periodic work is skipped.
        /// </summary>
        float nextFind;
        float nextScan, nextActors;
        float nextSkin;
        float nextVolTry;

        /// <summary>
        /// Real seconds accumulated toward the next trail history shift.
        /// </summary>
        float trailTimer;
        /// <summary>
        /// Throttle times for the timeScale override message and for Err.
        /// </summary>
        float lastForceLog;
        float lastErr;

        // ---------- world and memory ----------
        bool grayApplied;
        /// <summary>
        /// Set whenever new lights or materials are recorded, so the next grayscale pass reapplies
        /// even if g has not changed.
        /// </summary>
        bool grayDirty;
        /// <summary>
        /// The g last written to lights and materials. -1 guarantees the first pass writes.
        /// </summary>
        float lastAppliedG = -1;

        // everything we recolour
        readonly List<Actor> allActors = new List<Actor>();
        /// <summary>
        /// Each record pairs an object with its colours from first sight, and those are what
        /// RestoreGray writes back.
        /// </summary>
        readonly List<LightRec> lights = new List<LightRec>();
        readonly List<MatRec> mats = new List<MatRec>();
        /// <summary>
        /// Instance IDs already handled, so the scan every 2 s only records objects it has not seen
        /// before.
        /// </summary>
        readonly HashSet<int> seenMats = new HashSet<int>();
        readonly HashSet<int> seenRenderers = new HashSet<int>();
        readonly HashSet<int> seenLights = new HashSet<int>();
        /// <summary>
        /// Other players' original skin colours, keyed by actor instance ID and captured lazily
        /// while grayscale is applied.
        /// </summary>
        readonly Dictionary<int, SkinRec> skins = new Dictionary<int, SkinRec>();

        /// <summary>
        /// Render settings captured by CaptureEnv when grayscale starts from zero.
        /// </summary>
        Color origAmb, origSky, origEq, origGr, origFog;

        // post processing
        Volume vol;
        /// <summary>
        /// Built once by EnsureVolume. Only the effect references are used later to drive values.
        /// </summary>
        VolumeProfile profile;
        Bloom bloom;
        ChromaticAberration chroma;
        LensDistortion lens;
        /// <summary>
        /// 0..1 strength of the lens warp, following how far the nearest other player is.
        /// </summary>
        float warpBlend;

        // limb trails
        bool vfxShown;
        /// <summary>
        /// histInit false makes the next UpdateVfx fill every history slot with the current
        /// position, so a trail never stretches from stale points.
        /// </summary>
        bool histInit;
        GameObject vfxRoot;
        readonly List<Trail> trails = new List<Trail>();
        /// <summary>
        /// One material per segment age, shared by that segment index across all six trails.
        /// </summary>
        readonly Material[] coreMats = new Material[7];
        readonly Material[] haloMats = new Material[7];

        // which hand currently holds something
        bool leftHeld, rightHeld;

        // ---------- input ----------
        [DllImport("user32.dll")] static extern short GetAsyncKeyState(int vKey);
        /// <summary>
        /// GetAsyncKeyState sets the high bit of its result while the key is currently held. The
        /// key is read even when the game window is unfocused, which is why callers also check
        /// Application.isFocused.
        /// </summary>
        static bool Down(int vk) { return (GetAsyncKeyState(vk) & 0x8000) != 0; }

        // ---------- Il2Cpp helpers ----------
        static T Comp<T>(GameObject go) where T : Il2CppObjectBase
        {
            var c = go.GetComponent(Il2CppType.Of<T>());
            return c == null ? default(T) : c.TryCast<T>();
        }

        /// <summary>
        /// Adds a component by its Il2Cpp type and casts it back to the managed wrapper type.
        /// </summary>
        static T AddComp<T>(GameObject go) where T : Il2CppObjectBase
        {
            var c = go.AddComponent(Il2CppType.Of<T>());
            return c.TryCast<T>();
        }

        // ---------- colour helpers ----------
        static float Smooth(float x)
        {
            x = Mathf.Clamp01(x);
            // Smoothstep curve, easing in and out. For example, 0.25 maps to 0.0625 * 2.5 = 0.156,
            // 0.5 stays 0.5, and input outside 0..1 is clamped first.
            return x * x * (3f - 2f * x);
        }

        // perceived luminance
        static float Lum(Color c)
        {
            // The weights sum to 1, so white has luminance 1 and black has 0.
            return 0.299f * c.r + 0.587f * c.g + 0.114f * c.b;
        }

        // reads muted, optionally tints the blue
        static Color Gray(Color c, float mul, float blue = 1f)
        {
            float v = Lum(c) * mul;
            // Example: pure red (1,0,0) with mul 0.7 gives v = 0.2093, then blue is scaled by the
            // blue factor. Alpha is kept.
            return new Color(v, v, v * blue, c.a);
        }

        // rigidbody of a body part, null safe
        static Rigidbody RB(BodyPart p)
        {
            if (p == null) return null;
            // Returns null for a missing part, and BuildParts relies on this for actors without
            // some limbs.
            return p.PartRigidbody;
        }

        /// <summary>
        /// One timer is shared by all call sites, so within 3 s after any logged error, every other
        /// error is silently dropped.
        /// </summary>
        void Err(string where, Exception e)
        {
            // rate limit so a bad call does not flood the log every frame
            if (Time.unscaledTime - lastErr > 3f)
            {
                lastErr = Time.unscaledTime;
                LoggerInstance.Error(where + ": " + e.Message);
            }
        }

        // ============================================================
        public override void OnInitializeMelon()
        {
            LoggerInstance.Msg("Flash 1.0.0 loaded. Press Q in a match.");
        }

        public override void OnSceneWasLoaded(int buildIndex, string sceneName)
        {
            // Scene loads reset state. Time is restored first if the mode was on.
            try { ResetAll(); }
            catch (Exception e) { Err("ResetAll", e); }
        }

        public override void OnUpdate()
        {
            // Every callback is wrapped so one failure does not stop the game loop. Err limits how
            // often these failures are logged.
            try { UpdateMain(); }
            catch (Exception e) { Err("Update", e); }
        }

        public override void OnLateUpdate()
        {
            // Time is enforced again here because the game may have changed timeScale during its
            // own Update.
            try { EnforceTime(); UpdateFov(); UpdateVfx(Time.unscaledDeltaTime); }
            catch (Exception e) { Err("LateUpdate", e); }
        }

        public override void OnFixedUpdate()
        {
            // Time is enforced before physics work so the physics step uses the slowed fixed step.
            try { EnforceTime(); FixedWork(); }
            catch (Exception e) { Err("FixedUpdate", e); }
        }

        void UpdateMain()
        {
            // Fades and ramps use unscaled time, so they run at the same real speed whether or not
            // the world is slowed.
            float udt = Time.unscaledDeltaTime;

            // Q toggles
            bool q = Application.isFocused && Down(0x51);
            // Edge detection: toggles once per press, not every frame the key is held.
            if (q && !qWas) Toggle();
            qWas = q;

            if (active)
            {
                EnforceTime();

                // The player is re-found if the actor vanished or lost its hips, for example after
                // a respawn. FindLocal throttles itself to every 0.5 s here.
                if (me == null || !Usable(me))
                {
                    Actor a = FindLocal(false);
                    if (a != null) AdoptPlayer(a);
                }
                ReadInput();

                // Actors are listed every 1 s and the world is scanned every 2 s, in real time.
                if (Time.unscaledTime >= nextActors)
                {
                    nextActors = Time.unscaledTime + 1f;
                    RefreshActors();
                }
                if (Time.unscaledTime >= nextScan)
                {
                    nextScan = Time.unscaledTime + 2f;
                    ScanWorld();
                }

                EnsureVolume();
                UpdateWarpBlend(udt);
            }
            else
            {
                // Clearing input when off makes the run blend below fall to zero.
                hasInput = false;
            }

            // These blends update even while off, so after a toggle the fade-out keeps running and
            // the grayscale, volume and FOV ease back. At 2.5 per second the full fade takes 0.4
            // s.
            grayFade = Mathf.MoveTowards(grayFade, active ? 1f : 0f, fadeSpeed * udt);
            // The run look only starts once speedRamp passes 0.1, so a tap of a key does not flash
            // the run effects.
            float rt = (active && hasInput && speedRamp > 0.1f) ? 1f : 0f;
            runBlend = Mathf.MoveTowards(runBlend, rt, 4f * udt);

            UpdateGrayscale();

            UpdateVolume();
        }

        void EnforceTime()
        {
            // Does nothing while off, so the game's own time changes are untouched after
            // deactivation.
            if (!active) return;

            // timeScale 0 means the game is paused, leave it alone
            if (Time.timeScale == 0f) return;

            // Small tolerance avoids rewriting and logging on float noise.
            if (Mathf.Abs(Time.timeScale - slowMoScale) > 0.001f)
            {
                if (Time.unscaledTime - lastForceLog > 2f)
                {
                    lastForceLog = Time.unscaledTime;
                    LoggerInstance.Msg("Game changed timeScale to " + Time.timeScale + ", forcing back");
                }
                Time.timeScale = slowMoScale;
            }
            // also lock the physics step so physics keeps the same resolution in slow motion
            float wanted = 0.02f * slowMoScale;
            // The tolerance avoids rewriting the step every call when it already matches.
            if (Mathf.Abs(Time.fixedDeltaTime - wanted) > 0.00001f)
                Time.fixedDeltaTime = wanted;
        }

        // ------------------------------------------------------------
        void Toggle()
        {
            if (!active)
            {
                // FindLocal with force skips its 0.5 s throttle. The candidate is held in a local
                // variable and stored in the field by AdoptPlayer.
                Actor me = FindLocal(true);
                if (me == null)
                {
                    LoggerInstance.Warning("No local player. LocalPlayers=" + dbgLocal + " CachedActors=" + dbgAll);
                    return;
                }
                active = true;

                // remember the real physics step, 0.02 is the Unity default.
                // if time is already slowed when this fires, fall back
                // to 0.02 rather than compounding (0.02 * slowMoScale each toggle)
                if (Time.fixedDeltaTime > 0.0001f && Time.timeScale >= 0.99f)
                    origFixed = Time.fixedDeltaTime;
                else
                    origFixed = 0.02f;

                // Both values are set at once here. EnforceTime keeps reasserting them afterwards.
                Time.timeScale = slowMoScale;
                Time.fixedDeltaTime = 0.02f * slowMoScale;

                // Order matters: the player and actors are known before the world scan, and the
                // volume exists before the warp blend is driven.
                AdoptPlayer(me);
                RefreshActors();
                ScanWorld();
                EnsureVolume();
                // The warp always starts from zero and fades in at warpFadeSpeed.
                warpBlend = 0f;
                LoggerInstance.Msg("Flash ON");
            }
            else
            {
                Deactivate();
                LoggerInstance.Msg("Flash OFF");
            }
        }

        /// <summary>
        /// Turns off time and movement effects at once. The grayscale and post effects are not
        /// touched here and fade out through grayFade.
        /// </summary>
        void Deactivate()
        {
            active = false;
            Time.timeScale = 1f;
            Time.fixedDeltaTime = origFixed;
            // Puts back the original groundSpeed on the boosted actor.
            RestoreBoost();
            wallRunning = false;
            speedRamp = 0f;
            heldRb = null;
            heldActor = null;
            hasInput = false;
        }

        void ResetAll()
        {
            // a new scene loaded. Put time back first if we were mid slowmo.
            if (active)
            {
                // Time is only written when the mode was on, so a scene load otherwise leaves the
                // game's own time settings alone.
                Time.timeScale = 1f;
                Time.fixedDeltaTime = origFixed;
            }
            active = false;
            grayFade = 0f;
            runBlend = 0f;
            speedRamp = 0f;
            warpBlend = 0f;
            wallRunning = false;
            heldRb = null;
            heldActor = null;

            me = null;
            P = null;
            boosted = null;
            standHeight = 0f;

            // Shared materials and persistent lights outlive the scene, so while grayscale is on or
            // still fading out their originals are written back first. The render settings are the
            // new scene's, so they are captured just before and RestoreGray leaves them as they are.
            if (grayApplied) { CaptureEnv(); RestoreGray(); }

            // Recorded objects belong to the old scene. Clearing the seen sets lets the next scan
            // record the new scene's lights and materials.
            lights.Clear(); mats.Clear();
            seenMats.Clear(); seenRenderers.Clear(); seenLights.Clear(); skins.Clear();
            allActors.Clear();

            grayApplied = false; grayDirty = false; lastAppliedG = -1f;
            lastLeftConn = null; lastRightConn = null;
            nextScan = 0f; nextActors = 0f; nextFind = 0f;

            // The persistent volume is kept but switched off. Setting weight to 0 means it shows
            // nothing until UpdateVolume drives it again.
            if (vol != null) { vol.weight = 0f; ((Behaviour)vol).enabled = false; }
            if (vfxShown && vfxRoot != null) vfxRoot.SetActive(false);
            vfxShown = false; histInit = false;
            // Trails are unbound from the old bodies. AdoptPlayer binds them to the next player.
            foreach (Trail t in trails) t.rb = null;
        }

        // ---------- finding the player ----------
        static bool Usable(Actor a)
        {
            if (a == null) return false;
            BodyHandeler h = a.bodyHandeler;
            if (h == null) return false;
            // An actor counts as usable only with a body handler and a hips part, since all body
            // control reads the hips.
            return h.Hips != null;
        }

        Actor FindLocal(bool force)
        {
            // When not forced, calls within 0.5 s of the previous one return null without
            // searching.
            if (!force && Time.unscaledTime < nextFind) return null;
            nextFind = Time.unscaledTime + 0.5f;

            dbgLocal = 0; dbgAll = 0;
            Actor found = null;

            try
            {
                // The game's local player list is tried first. If it is missing or throws, all
                // Actor objects are searched for the first usable one that is not AI.
                var locals = Actor.LocalPlayers;
                if (locals != null)
                    foreach (var a in locals)
                        if (a != null) { dbgLocal++; if (found == null && !a.IsAI && Usable(a)) found = a; }
            }
            catch (Exception) { }

            if (found == null)
            {
                try
                {
                    foreach (var a in UnityEngine.Object.FindObjectsOfType<Actor>())
                        if (a != null) { dbgAll++; if (found == null && !a.IsAI && Usable(a)) found = a; }
                }
                catch (Exception) { }
            }

            // Null when no human, usable actor exists.
            return found;
        }

        /// <summary>
        /// Collects the actor's part rigidbodies. The list `all` holds only the non-null ones, so
        /// loops over it need no null checks.
        /// </summary>
        Parts BuildParts(Actor a)
        {
            BodyHandeler h = a.bodyHandeler;
            Parts p = new Parts();
            p.ball   = RB(h.Ball);
            p.hips   = RB(h.Hips);
            p.waist  = RB(h.Waist);
            p.stomach= RB(h.Stomach);
            p.chest  = RB(h.Chest);
            p.head   = RB(h.Head);
            p.lArm   = RB(h.LeftArm);   p.lFore = RB(h.LeftForarm);  p.lHand = RB(h.LeftHand);
            p.rArm   = RB(h.RightArm);  p.rFore = RB(h.RightForarm); p.rHand = RB(h.RightHand);
            p.lThigh = RB(h.LeftThigh); p.lLeg  = RB(h.LeftLeg);     p.lFoot = RB(h.LeftFoot);
            p.rThigh = RB(h.RightThigh);p.rLeg  = RB(h.RightLeg);    p.rFoot = RB(h.RightFoot);

            Rigidbody[] all = { p.ball,p.hips,p.waist,p.stomach,p.chest,p.head,
                p.lArm,p.lFore,p.lHand,p.rArm,p.rFore,p.rHand,
                p.lThigh,p.lLeg,p.lFoot,p.rThigh,p.rLeg,p.rFoot };
            foreach (var r in all) if (r != null) p.all.Add(r);
            return p;
        }

        void AdoptPlayer(Actor a)
        {
            // Restoring first stops a re-adoption from reading an already boosted groundSpeed as
            // the original and multiplying it again.
            RestoreBoost();
            me = a;
            P = BuildParts(a);
            standHeight = 0f;
            wallRunning = false;
            heldRb = null; heldActor = null;
            lastLeftConn = null; lastRightConn = null;
            try { playerOrig = a.primaryColor; } catch (Exception) { playerOrig = Color.white; }

            try
            {
                // The game's ground speed is multiplied by 2.5 for the adopted actor while the
                // mode is on.
                origGround = a.groundSpeed;
                a.groundSpeed = origGround * 2.5f;
                boosted = a;
            }
            catch (Exception e) { Err("Boost", e); }

            // BuildVfx only builds once. Later adoptions just rebind the six trails.
            BuildVfx();
            // The order matches the six trails built in BuildVfx: chest, waist, both hands, both
            // feet.
            Rigidbody[] vtgt = { P.chest, P.waist, P.lHand, P.rHand, P.lFoot, P.rFoot };
            for (int i = 0; i < trails.Count && i < vtgt.Length; i++) trails[i].rb = vtgt[i];
            histInit = false;
        }

        void RestoreBoost()
        {
            if (boosted != null)
            {
                try
                {
                    // Errors are swallowed because the actor may already be destroyed when this
                    // runs.
                    boosted.groundSpeed = origGround;
                }
                catch (Exception) { }
            }
            boosted = null;
        }

        void RefreshActors()
        {
            // Rebuilt from scratch each second, so destroyed actors drop out.
            allActors.Clear();
            try
            {
                foreach (var a in UnityEngine.Object.FindObjectsOfType<Actor>())
                    if (a != null) allActors.Add(a);
            }
            catch (Exception) { }
        }

        // ---------- locomotion ----------
        void ReadInput()
        {
            // Each axis is the sum of two opposing key pairs, so pressing both keys of a pair
            // gives 0.
            float x = 0f, z = 0f;
            if (Application.isFocused)
            {
                if (Down(0x44) || Down(0x27)) x += 1f;
                if (Down(0x41) || Down(0x25)) x -= 1f;
                if (Down(0x57) || Down(0x26)) z += 1f;
                if (Down(0x53) || Down(0x28)) z -= 1f;

                // space: request a jump, valid for a short window
                bool space = Down(0x20);
                // A press opens a 0.15 s real-time window. A jump fired during that window
                // consumes it.
                if (space && !spaceWas) jumpUntil = Time.unscaledTime + 0.15f;
                spaceWas = space;
            }

            // no WASD? use the game's own movement vector.
            // take whichever of y and z carries the forward axis.
            if (x == 0f && z == 0f && me != null)
            {
                try
                {
                    // The game's movement vector is used as a fallback. Its forward component may
                    // sit in y or z, so the larger of the two is taken.
                    var d = me.controlHandeler.rawDirection;
                    float ix = d.x;
                    float iy = Mathf.Abs(d.z) > Mathf.Abs(d.y) ? d.z : d.y;
                    // A dead zone of 0.04 squared length, which is 0.2 in magnitude, ignores stick
                    // drift.
                    if (ix * ix + iy * iy > 0.04f)
                    {
                        x = ix;
                        z = iy;
                    }
                }
                catch (Exception) { }
            }

            // default to world forward if there is no camera
            Vector3 fwd = Vector3.forward;
            Camera cam = Camera.main;
            if (cam != null)
            {
                fwd = cam.transform.forward;
                // The camera forward is flattened, falling back to world forward when looking
                // straight up or down.
                fwd.y = 0f;
                if (fwd.sqrMagnitude < 0.0001f) fwd = Vector3.forward;
                fwd.Normalize();
            }
            // This is cross(up, fwd), forward turned 90 degrees to the right. For example, a
            // forward of (0,0,1) gives a right of (1,0,0).
            Vector3 right = new Vector3(fwd.z, 0f, -fwd.x);

            Vector3 d2 = fwd * z + right * x;
            // moveDir keeps its last value when input stops. hasInput is what tells the other code
            // whether to run.
            if (d2.sqrMagnitude > 0.04f)
            {
                // Normalizing gives diagonals the same speed as straight runs. For example, (1,1)
                // would otherwise have length 1.41.
                moveDir = d2.normalized;
                hasInput = true;
            }
            else hasInput = false;
        }

        /// <summary>
        /// True while the 0.15 s window opened by a space press is still running.
        /// </summary>
        bool JumpReq() { return Time.unscaledTime <= jumpUntil; }

        /// <summary>
        /// Linear search over the player's part list, used to ignore the player's own colliders in
        /// raycasts.
        /// </summary>
        bool IsOwnBody(Rigidbody rb)
        {
            if (rb == null || P == null) return false;
            for (int i = 0; i < P.all.Count; i++) if (P.all[i] == rb) return true;
            return false;
        }

        // our own ground check. Cast from the hips straight down. If something solid
        // is within a little more than your standing height, you are on it.
        bool GroundBelow()
        {
            try
            {
                // Reaches 1.35 times the measured hip-to-foot height, or 1.6 before any height has
                // been measured.
                float reach = standHeight > 0.2f ? standHeight * 1.35f : 1.6f;
                // RaycastAll over every layer, ignoring triggers. Hits come in no particular
                // order, so any hit that is not the player's own body means grounded.
                var hits = Physics.RaycastAll(P.hips.position, Vector3.down, reach, -1,
                    QueryTriggerInteraction.Ignore);
                if (hits == null) return false;
                for (int i = 0; i < hits.Length; i++)
                {
                    var col = hits[i].collider;
                    if (col == null || col.isTrigger) continue;
                    Rigidbody rb = col.attachedRigidbody;
                    if (rb != null && IsOwnBody(rb)) continue;
                    return true;
                }
            }
            catch (Exception) { }
            return false;
        }

        void FixedWork()
        {
            // Needs an adopted player with hips. Until then the world is slowed but the player is
            // not driven.
            if (!active || me == null || P == null || P.hips == null) return;

            // speeds below are real-time speeds, so divide by the time scale
            float ts = Mathf.Max(Time.timeScale, 0.05f);
            // The physics step in real seconds. For example, 0.004 / 0.2 = 0.02 real seconds per
            // step. The 0.05 floor keeps the divisions finite.
            float realDt = Time.fixedDeltaTime / ts;
            float now = Time.unscaledTime;

            ControlHandeler ch = me.controlHandeler;

            // game flag OR raycast hit = grounded.
            bool gameGround = ch != null && ch.onGround;
            // Either source counts as ground. Ground contact also clears the wall-run ground
            // requirement and records the contact time.
            bool ray = GroundBelow();
            bool grounded = gameGround || ray;
            if (grounded) { wallNeedGround = false; lastGroundT = now; }

            // the ground flags flicker right after a jump, so accept a recent ground
            // contact within 0.25s as well.
            bool runGround = (grounded && now - lastJump > 0.30f) ||
                             (now - lastGroundT < 0.25f && now - lastJump > 0.35f);

            // grab tracking, throwing on release
            try { GrabLogic(ts); }
            catch (Exception e) { Err("GrabLogic", e); }

            // GrabLogic runs first so the holding flag reflects this step's grab state before the
            // speed is chosen.
            holding = heldRb != null;
            MeasureStand(grounded);

            // not wall running yet, so try to start one
            if (!wallRunning) TryStartWall(grounded);

            if (hasInput && now >= nextRunLog)
            {
                nextRunLog = now + 2f;
                LoggerInstance.Msg("Run: flag=" + gameGround + " ray=" + ray +
                    " runGround=" + runGround + " anim=" + (hasInput && runGround && !wallRunning) +
                    " wall=" + wallRunning + " stand=" + standHeight);
            }

            // While wall running, DriveWall alone moves the body and all ground locomotion below
            // is skipped.
            if (wallRunning)
            {
                DriveWall(ts, realDt, grounded);
                return;
            }

            // spring the run speed up from where it was, so stopping and running back
            // re-accelerate smoothly instead of snapping to full speed instantly
            speedRamp = hasInput ? Mathf.MoveTowards(speedRamp, 1f, accelTime * realDt) : 0f;

            // hold to stop: keep bleeding leftover velocity for a moment after input ends
            const float stopHold = 0.3f;
            if (hasInput)
            {
                stopTimer = stopHold;
                // Target speed in game units. At ramp 0 it is 0.45 * 5.5 / 0.2 = 12.4, at full
                // ramp 27.5, and 24.75 while holding something.
                float target = realTimeRunSpeed * (holding ? grabSpeedFactor : 1f)
                             * Mathf.Lerp(0.45f, 1f, speedRamp) / ts;
                Vector3 runVel = moveDir * target;
                // steer the horizontal velocity toward the run velocity, keep vertical
                foreach (var rb in P.all)
                {
                    Vector3 v0 = rb.velocity;
                    // Each step moves 45% of the way from the current horizontal velocity to the
                    // run velocity, so turns blend over a few steps. Vertical velocity is left for
                    // gravity and jumps.
                    Vector3 nv = Vector3.Lerp(new Vector3(v0.x, 0f, v0.z), runVel, 0.45f);
                    rb.velocity = new Vector3(nv.x, v0.y, nv.z);
                }
            }
            else if (stopTimer > 0f)
            {
                stopTimer -= realDt;
                foreach (var rb in P.all)
                {
                    Vector3 v = rb.velocity;
                    // Horizontal velocity is cut to 15% each step for 0.3 real seconds, about 15
                    // steps, so the body stops almost at once.
                    rb.velocity = new Vector3(v.x * 0.15f, v.y, v.z * 0.15f);
                }
            }

            // jump: kick straight up at real-time speed
            if (JumpReq() && grounded && now - lastJump > 0.28f)
            {
                // The request is consumed so one press gives one jump, and lastJump drives the
                // ground and velocity-cap timings.
                jumpUntil = 0f;
                lastJump = now;
                foreach (var rb in P.all)
                {
                    Vector3 v = rb.velocity;
                    // Every part gets the same upward speed, 27.5 game units or 5.5 m/s in real
                    // time, so the ragdoll lifts as one piece.
                    rb.velocity = new Vector3(v.x, realTimeRunSpeed / ts, v.z);
                }
            }

            // -------- airborne --------
            if (!grounded)
            {
                // add the missing gravity so the fall looks like real-time gravity
                // instead of a slow floaty arc
                float offset = -Physics.gravity.y * (1f / (ts * ts) - 1f) * Time.fixedDeltaTime;
                foreach (var rb in P.all)
                {
                    Vector3 v = rb.velocity;
                    rb.velocity = new Vector3(v.x, v.y - offset, v.z);
                }
            }

            if (hasInput && runGround)
            {
                // Adds 0.32 rad per 0.02 s step, so a full stride cycle takes about 20 steps,
                // roughly 0.39 s of real time.
                runPhase += realDt * 16f;
                try { NarutoRun(moveDir, ts); }
                catch (Exception e) { Err("NarutoRun", e); }
                DampLimbs(ts);

                // cap the upward jerk a foot plant can feed into the body, except
                // shortly after a jump
                if (now - lastJump > 0.4f)
                {
                    // Limits upward speed to 15 game units (3 m/s real) so foot contacts don't
                    // bounce the body, but not within 0.4 s of a jump, which would clip the jump.
                    float cap = 3f / ts;
                    foreach (var rb in P.all)
                    {
                        Vector3 v = rb.velocity;
                        if (v.y > cap) rb.velocity = new Vector3(v.x, cap, v.z);
                    }
                }
            }
        }

        // standing height tracks hip height above the lower foot. You only stand fully
        // upright on your feet, so only trust that reading while you are grounded.
        void MeasureStand(bool grounded)
        {
            // Only readings taken on the ground are used. Heights outside 0.25..3 are rejected as
            // ragdoll glitches.
            if (!grounded || P.lFoot == null || P.rFoot == null) return;
            float feetLow = Mathf.Min(P.lFoot.position.y, P.rFoot.position.y);
            float h = P.hips.position.y - feetLow;
            // A reading like this appears when the ragdoll is tumbling or when a foot position is
            // stale.
            if (h < 0.25f || h > 3f) return;

            // The first valid reading is taken as is. Later readings ease toward the live value by
            // 5% of the gap per step.
            if (standHeight <= 0f)
            {
                standHeight = h;
                return;
            }

            if (hasInput)
            {
                // Running: only ever grow, otherwise the running crouch leaks into
                // standHeight over time.
                if (h > standHeight)
                    standHeight = Mathf.Lerp(standHeight, h, 0.05f);
            }
            else
            {
                // Idle: ease the stored height toward the live reading.
                if (h > standHeight * 0.85f)
                    standHeight = Mathf.Lerp(standHeight, h, 0.05f);
            }
        }

        // ---------- body control ----------
        // target: world direction to turn a body part's up axis toward.
        void Align(Rigidbody rb, Vector3 target, float ts)
        {
            // Turns the part's up axis toward target by setting angular velocity. Nothing is done
            // when the axes are already parallel or exactly opposite, since their cross product is
            // then near zero.
            if (rb == null) return;
            Vector3 up = rb.transform.up;
            Vector3 axis = Vector3.Cross(up, target);
            float m = axis.magnitude;
            if (m < 0.0001f) return;

            // atan2 of the sine and cosine gives the angle over the full 0..π range without the
            // precision loss of acos near 0.
            float angle = Mathf.Atan2(m, Vector3.Dot(up, target));
            axis /= m;
            // The spin rate is proportional to the angle and capped. For example, 0.5 rad gives 6
            // / 0.2 = 30 rad/s, and the cap is 8 / 0.2 = 40.
            float spd = Mathf.Min(angle * alignGain / ts, 8f / ts);
            // Blending 70% toward the wanted spin keeps some existing motion, which softens sudden
            // snaps.
            rb.angularVelocity = Vector3.Lerp(rb.angularVelocity, axis * spd, 0.7f);
        }

        // a blend of up and the run direction
        void AlignW(Rigidbody rb, Vector3 dir, float wu, float wd, float ts)
        {
            // The weights set the lean from vertical. For example, hips at 0.92 up and 0.38
            // forward lean about 22 degrees, and the chest at 0.74 and 0.67 about 42 degrees.
            Vector3 t = (Vector3.up * wu + dir * wd).normalized;
            Align(rb, t, ts);
        }

        // pulls a body part toward a world point, on top of a velocity
        // the caller already composed for the whole body.
        void PullTo(Rigidbody rb, Vector3 target, float gain, float ts, Vector3 bv)
        {
            if (rb == null) return;
            // Spring velocity toward the target. For example, 0.1 m away with gain 10 at ts 0.2
            // gives 5 game units, capped at 30.
            Vector3 want = (target - rb.position) * gain / ts;
            float m = want.magnitude;
            float maxSpd = 6f / ts;
            if (m > maxSpd) want *= (maxSpd / m);
            // 80% of the part's velocity is replaced by the body velocity plus the spring, so the
            // limb moves with the body and settles on its target.
            rb.velocity = Vector3.Lerp(rb.velocity, bv + want, 0.8f);
        }

        // caps each limb's angular velocity and a little damps it, so limbs feel weighty
        // but never get left spinning at high speed
        void DampLimbs(float ts)
        {
            // The cap scales with the time scale like the other speeds. The damping factor is
            // applied every step after capping.
            float cap = limbMaxSpin / ts;
            Rigidbody[] rbs = { P.lArm, P.lFore, P.lHand, P.rArm, P.rFore, P.rHand,
                P.lThigh, P.lLeg, P.lFoot, P.rThigh, P.rLeg, P.rFoot };
            foreach (var rb in rbs)
            {
                if (rb == null) continue;
                Vector3 a = rb.angularVelocity;
                float m = a.magnitude;
                if (m > cap) a *= cap / m;
                rb.angularVelocity = a * limbSpinDamp;
            }
        }

        // Hold a rigid forward lean by aligning only the hips, spine and head.
        // Arms trail behind, legs are pulled through a stride cycle.
        void NarutoRun(Vector3 dir, float ts)
        {
            AlignW(P.hips,    dir, 0.92f, 0.38f, ts);
            AlignW(P.waist,   dir, 0.82f, 0.57f, ts);
            AlignW(P.stomach, dir, 0.78f, 0.62f, ts);
            AlignW(P.chest,   dir, 0.74f, 0.67f, ts);
            AlignW(P.head,    dir, grabSpeedFactor, slowMoScale, ts);

            // L is the length used to scale every limb target below. It has a floor so unmeasured
            // heights still give sensible poses.
            float L = Mathf.Max(standHeight, bloomScatter);

            // if the hips sag below standing height, push the upper body back up
            if (standHeight > 0.2f && P.lFoot != null && P.rFoot != null)
            {
                float feetLow = Mathf.Min(P.lFoot.position.y, P.rFoot.position.y);
                // td is how far the hips sit below the target height above the lower foot. A
                // positive value means the body sags.
                float td = (standHeight * limbSpinDamp) - (P.hips.position.y - feetLow);
                if (td > 0f)
                {
                    // Upward speed proportional to the sag and capped. For example, a 0.1 sag
                    // gives 0.8 / 0.2 = 4 game units. A part already rising faster is not slowed.
                    float pump = Mathf.Min(td * 8f / ts, fadeSpeed / ts);
                    foreach (var rb in new[] { P.hips, P.waist, P.stomach, P.chest, P.head })
                    {
                        if (rb == null) continue;
                        Vector3 v = rb.velocity;
                        if (v.y < pump) rb.velocity =
                            new Vector3(v.x, Mathf.Lerp(v.y, pump, 0.5f), v.z);
                    }
                }
            }

            // snapshot of the body velocity this step; every PullTo adds its pull on top
            Vector3 bodyVel = P.hips.velocity;

            Vector3 sideways = Vector3.Cross(Vector3.up, dir).normalized;
            Vector3 chestPos = (P.chest != null) ? P.chest.position : P.hips.position;

            ControlHandeler ch = me.controlHandeler;
            // Limbs being used to punch or grab are left to the game, so attacks and grips still
            // work while running.
            bool leftBusy = ch.leftPunch || ch.leftGrab || leftHeld;
            bool rightBusy = ch.rightPunch || ch.rightGrab || rightHeld;

            // when the hand is not busy, float it behind your shoulder so it trails
            // instead of hanging slack
            if (!leftBusy)
                SweepArm(P.lArm, P.lFore, P.lHand, chestPos, dir, -sideways, L, ts, bodyVel);
            if (!rightBusy)
                SweepArm(P.rArm, P.rFore, P.rHand, chestPos, dir, sideways, L, ts, bodyVel);

            // legs: half a cycle apart
            Vector3 hp = P.hips.position;
            // The phases differ by π, so one leg is always in the swing half while the other is in
            // stance.
            PullLeg(runPhase, -1f, P.lThigh, P.lLeg, P.lFoot, hp, dir, sideways, L, ts, bodyVel);
            PullLeg(runPhase + Mathf.PI, 1f, P.rThigh, P.rLeg, P.rFoot, hp, dir, sideways, L, ts, bodyVel);
        }

        // pulls one arm back behind the shoulder
        void SweepArm(Rigidbody arm, Rigidbody fore, Rigidbody hand, Vector3 cp,
            Vector3 dir, Vector3 s, float L, float ts, Vector3 bv)
        {
            // Targets sit to the side of and behind the chest, moving further back toward the
            // hand, so the arm trails along the body.
            PullTo(arm,  cp + s * 0.22f * L - dir * 0.18f * L - Vector3.up * 0.05f * L, 10f, ts, bv);
            PullTo(fore, cp + s * 0.26f * L - dir * 0.36f * L - Vector3.up * 0.04f * L, 10f, ts, bv);
            PullTo(hand, cp + s * 0.28f * L - dir * 0.56f * L + Vector3.up * 0.02f * L, 10f, ts, bv);
        }

        // one leg through the stride: sin(ph) drives fore/aft reach, cos(ph) the
        // lift of the foot on the swing half.
        void PullLeg(float ph, float sgn, Rigidbody thigh, Rigidbody shin, Rigidbody foot,
            Vector3 hp, Vector3 dir, Vector3 side, float L, float ts, Vector3 bv)
        {
            float s = Mathf.Sin(ph);
            float q = Mathf.Cos(ph);
            float fore = s * 0.55f * L;                // fore/aft reach
            // The cosine's positive half lifts the foot. For example, at phase 0 the foot sits
            // under the hip, raised 0.42L. At π/2 it reaches 0.55L forward with no lift. At 3π/2
            // it is 0.55L back and on the ground line.
            float qUp = Mathf.Max(0f, q);              // 0 during the stance half, full at mid-swing
            float lift = qUp * 0.42f * L;              // lift the foot toward height*0.42-ish at mid-swing
            // Sideways offset that spreads the feet apart; the two legs pass opposite signs.
            Vector3 f = side * sgn * 0.12f * L;

            // foot: hangs down in stance, on the swing half it rises up front
            Vector3 footP = new Vector3(hp.x, hp.y - L, hp.z) + dir * fore + f
                + Vector3.up * lift;
            // shin: follows the stride, partway toward the foot's height
            Vector3 shinP = hp + dir * (fore * 0.6f + 0.1f * L * qUp) + f
                + Vector3.down * (0.62f * L - lift * 0.55f);
            // thigh: just below the hip, leaning with the stride
            Vector3 thighP = hp + dir * (0.12f * L + fore * 0.35f + 0.12f * L * qUp) + f
                + Vector3.down * (0.28f * L - lift * 0.3f);

            PullTo(thigh, thighP, 10f, ts, bv);
            PullTo(shin, shinP, 10f, ts, bv);
            PullTo(foot, footP, 10f, ts, bv);
        }

        // ---------- wall running ----------
        // casts from the body toward the run direction, returns true and fills in the
        // wall's normal if something solid is within dist.
        bool FindWall(Vector3 origin, Vector3 dir, float dist, out Vector3 n, out float d)
        {
            n = Vector3.zero; d = 0f;
            // Picks the nearest hit that is not a trigger, not a dynamic rigidbody, and has a
            // surface normal with |y| at most 0.35, which means surfaces at least about 70 degrees
            // from horizontal.
            var hits = Physics.RaycastAll(origin, dir, dist, -1, QueryTriggerInteraction.Ignore);
            if (hits == null) return false;
            float best = 1e9f;
            bool found = false;
            for (int i = 0; i < hits.Length; i++)
            {
                RaycastHit h = hits[i];
                Collider c = h.collider;
                if (c == null || c.isTrigger) continue;
                Rigidbody rb = c.attachedRigidbody;
                // Kinematic rigidbodies still count, so moving platforms can be run on.
                if (rb != null && !rb.isKinematic) continue;   // skip bodies and props
                if (Mathf.Abs(h.normal.y) > 0.35f) continue;   // floors are floors, not walls
                if (h.distance < best)
                {
                    best = h.distance;
                    n = h.normal;
                    d = h.distance;
                    found = true;
                }
            }
            return found;
        }

        void TryStartWall(bool grounded)
        {
            // A wall run starts only while moving, while any configured key is held, after the
            // lock time, and, after a timed-out run, once the ground has been touched.
            if (!hasInput) return;
            if (wallRunKey != 0 && !Down(wallRunKey)) return;
            float now = Time.unscaledTime;
            if (now < wallLockUntil) return;
            if (wallNeedGround && !grounded) return;

            Vector3 from = (P.chest != null) ? P.chest.position : P.hips.position;
            Vector3 n;
            float d;
            if (!FindWall(from, moveDir, wallCheckDist, out n, out d)) return;
            // The normal is flattened and renormalized, so sloped walls still give a purely
            // horizontal push direction.
            n.y = 0f;
            if (n.sqrMagnitude < 0.0001f) return;
            n.Normalize();

            // must be pressing roughly into the wall
            if (Vector3.Dot(moveDir, -n) < 0.6f) return;

            wallRunning = true;
            wallN = n;
            wallStart = now;
            LoggerInstance.Msg("Wall run start");
        }

        /// <summary>
        /// lockTime blocks an immediate restart. needGround demands a landing first.
        /// </summary>
        void EndWall(float lockTime, bool needGround)
        {
            wallRunning = false;
            wallLockUntil = Time.unscaledTime + lockTime;
            wallNeedGround = needGround;
        }

        /// <summary>
        /// Sets every part to the same velocity so the ragdoll leaves the wall as one piece.
        /// </summary>
        void SetAllVel(Vector3 v)
        {
            foreach (var rb in P.all) rb.velocity = v;
        }

        /// <summary>
        /// Checks run in priority order: jump kick, then letting go, then the time limit, then
        /// re-finding the wall. Only when all pass is the climb driven for this step.
        /// </summary>
        void DriveWall(float ts, float realDt, bool grounded)
        {
            float now = Time.unscaledTime;

            // 1) kick off the wall
            Vector3 up = Vector3.up;

            if (JumpReq())
            {
                jumpUntil = 0f;
                lastJump = now;
                // 4.5 m/s outward and 5.2 m/s upward in real time, which is 22.5 and 26 game units
                // at ts 0.2.
                Vector3 kick = wallN * 4.5f + up * 5.2f;
                SetAllVel(kick / ts);
                EndWall(0.3f, false);
                LoggerInstance.Msg("Wall jump");
                return;
            }

            // 2) still pressing into the wall? if not, drop off
            if (!hasInput || Vector3.Dot(moveDir, -wallN) < 0f)
            {
                // Releasing input or turning away from the wall, at a dot below 0, ends the run
                // with only a short lock.
                EndWall(0.3f, false);
                return;
            }

            // 3) run length for this wall
            if (now - wallStart > wallRunTime)
            {
                // A timeout locks for 0.6 s and requires ground, so the player cannot chain runs
                // up the same wall in midair.
                EndWall(0.6f, true);
                return;
            }

            // 4) find the wall again
            float L = Mathf.Max(standHeight, 0.6f);
            // Preferred gap between the hips and the wall. For example, a standing height of 1
            // gives 0.8.
            float restDist = (standHeight > 0.2f) ? standHeight * 0.8f : 0.7f;
            Vector3 wallPt;
            float curDist;
            // Casts back toward the wall from the hips. The out value named wallPt receives the
            // surface normal here.
            if (!FindWall(P.hips.position, -wallN, 1.98f, out wallPt, out curDist))
            {
                // lost the wall: past the first moments, hop over the top
                if (now - wallStart > 0.15f)
                {
                    lastJump = now;
                    SetAllVel((-wallN * 3.2f + up * 2.5f) / ts);
                    EndWall(0.3f, false);
                    return;
                }
                // Early in a run the old normal and rest distance are kept, so a brief missed cast
                // does not end the run.
                wallPt = wallN;
                curDist = restDist;
            }
            else
            {
                wallPt.y = 0f;
                // The stored normal follows the wall's shape each step, so curved or angled walls
                // are tracked.
                if (wallPt.sqrMagnitude > 0.0001f) { wallPt.Normalize(); wallN = wallPt; }
                else wallPt = wallN;
            }

            // forward run direction, projected onto the wall plane
            Vector3 runDir = moveDir - Vector3.Dot(moveDir, wallPt) * wallPt;
            runDir.y = 0f;

            // press toward the wall to hold rest distance
            float spring = 0.6f + Mathf.Clamp((curDist - restDist) * 4f, -1.5f, 2.5f);
            // Climb at 4.5 m/s real, drift at 2.2 m/s along the wall, and press with the spring;
            // all three are divided by ts into game units.
            Vector3 target = (up * wallClimbSpeed + runDir * 2.2f - wallPt * spring) / ts;
            foreach (var rb in P.all)
                rb.velocity = Vector3.Lerp(rb.velocity, target, 0.6f);

            // body leans up the wall, feet step on it, arms stabilize
            Vector3 bodyDir = (up * 0.85f + wallPt * 0.45f).normalized;
            Align(P.hips, bodyDir, ts);
            Align(P.waist, bodyDir, ts);
            Align(P.stomach, bodyDir, ts);
            Align(P.chest, bodyDir, ts);
            Align(P.head, (up * 0.9f + wallPt * 0.2f).normalized, ts);

            runPhase += realDt * 14f;
            Vector3 sideways = Vector3.Cross(up, wallPt).normalized;
            Vector3 hp = P.hips.position;
            Vector3 chestPos = (P.chest != null) ? P.chest.position : hp;
            // Point on the wall surface at hip height. The feet are placed relative to it.
            Vector3 footAnchor = hp - wallPt * curDist;   // point on the wall
            Vector3 bodyVel = P.hips.velocity;

            WallLeg(runPhase, -1f, P.lThigh, P.lLeg, P.lFoot, hp, footAnchor, wallPt, up, sideways, L, ts, bodyVel);
            WallLeg(runPhase + Mathf.PI, 1f, P.rThigh, P.rLeg, P.rFoot, hp, footAnchor, wallPt, up, sideways, L, ts, bodyVel);

            ControlHandeler ch = me.controlHandeler;
            bool leftBusy = ch.leftPunch || ch.leftGrab || leftHeld;
            bool rightBusy = ch.rightPunch || ch.rightGrab || rightHeld;
            if (!leftBusy)
                WallArm(P.lArm, P.lFore, P.lHand, chestPos, wallPt, up, -sideways, L, ts, bodyVel);
            if (!rightBusy)
                WallArm(P.rArm, P.rFore, P.rHand, chestPos, wallPt, up, sideways, L, ts, bodyVel);

            DampLimbs(ts);
        }

        void WallLeg(float ph, float sgn, Rigidbody thigh, Rigidbody shin, Rigidbody foot,
            Vector3 hp, Vector3 wallPt, Vector3 n, Vector3 up, Vector3 side, float L, float ts, Vector3 bv)
        {
            float s = Mathf.Sin(ph);
            // The foot rests 0.08 off the wall and 0.45L below hip level, stepping up and down by
            // 0.2L with the phase.
            Vector3 footP = wallPt + n * 0.08f + up * (-0.45f * L + s * 0.2f * L) + side * sgn * 0.12f * L;
            // Shin and thigh sit between hip and foot, pushed outward from the wall so the knee
            // bends away from it.
            Vector3 shinP = (hp + footP) * 0.5f + n * 0.12f * L;
            Vector3 thighP = hp + (footP - hp) * 0.3f + n * 0.08f * L;
            PullTo(thigh, thighP, 10f, ts, bv);
            PullTo(shin, shinP, 10f, ts, bv);
            PullTo(foot, footP, 10f, ts, bv);
        }

        void WallArm(Rigidbody arm, Rigidbody fore, Rigidbody hand, Vector3 cp, Vector3 n, Vector3 up,
            Vector3 s, float L, float ts, Vector3 bv)
        {
            // Arms hang below the chest, spread to the sides and slightly out from the wall.
            PullTo(arm, cp - up * 0.15f * L + s * 0.22f * L, 10f, ts, bv);
            PullTo(fore, cp - up * 0.30f * L + n * 0.10f * L + s * 0.28f * L, 10f, ts, bv);
            PullTo(hand, cp - up * 0.45f * L + n * 0.12f * L + s * 0.30f * L, 10f, ts, bv);
        }

        // ---------- grab logic ----------
        // track when each grab joint connects, and make the grip unbreakable.
        void Protect(ConfigurableJoint j, ref Rigidbody last)
        {
            // Runs every fixed step for each grab joint. Break limits are set to infinity each
            // time, so grips never snap on their own.
            Rigidbody now = j.connectedBody;
            // Logs only when the connected body changes, not every step.
            if (now != last)
            {
                last = now;
                if (now != null)
                {
                    LoggerInstance.Msg("Grab joint original breakForce=" + j.breakForce + " breakTorque=" + j.breakTorque);
                }
            }
            j.breakForce = float.PositiveInfinity;
            j.breakTorque = float.PositiveInfinity;
        }

        /// <summary>
        /// The left hand wins when both hands hold something. A throw happens only on a release
        /// while movement input is held. A still release just lets go.
        /// </summary>
        void GrabLogic(float ts)
        {
            BodyHandeler bh = me.bodyHandeler;

            // find which hand currently has a body
            Rigidbody lCur = null, rCur = null;
            ConfigurableJoint lc = bh.leftGrabJoint;
            ConfigurableJoint rc = bh.rightGrabJoint;
            if (lc != null) { Protect(lc, ref lastLeftConn); lCur = lc.connectedBody; }
            if (rc != null) { Protect(rc, ref lastRightConn); rCur = rc.connectedBody; }
            leftHeld  = lCur != null;
            rightHeld = rCur != null;

            Rigidbody now = lCur != null ? lCur : rCur;

            if (now != null)
            {
                if (heldRb != now)
                {
                    heldRb = now;
                    // The owner is looked up once per new body, not every step.
                    heldActor = FindOwner(now);
                }
            }
            else if (heldRb != null)
            {
                // released while running: throw it along the run direction
                if (hasInput) ThrowBody(ts);
                heldRb = null;
                heldActor = null;
            }
        }

        /// <summary>
        /// The parent Actor lookup is tried first. If that fails, each usable actor's parts are
        /// rebuilt and compared, which allocates for every actor. Returns null for a prop or for
        /// the player's own body.
        /// </summary>
        Actor FindOwner(Rigidbody rb)
        {
            try
            {
                var comp = rb.GetComponentInParent(Il2CppType.Of<Actor>());
                if (comp != null)
                {
                    Actor a = comp.TryCast<Actor>();
                    if (a != null && a != me) return a;
                }
            }
            catch (Exception) { }
            foreach (var a in allActors)
            {
                if (a == null || a == me || !Usable(a)) continue;
                var ps = BuildParts(a);
                foreach (var p in ps.all)
                    if (p == rb) return a;
            }
            return null;
        }

        void ThrowBody(float ts)
        {
            // Built in real-time m/s, then divided by ts, like every other speed.
            Vector3 vel = moveDir * throwSpeed + Vector3.up * throwLift;
            vel /= ts;
            try
            {
                // When the owner is known, every part gets the same added velocity so the whole
                // ragdoll flies together. Otherwise only the held rigidbody is pushed.
                if (heldActor != null && Usable(heldActor))
                {
                    var ps = BuildParts(heldActor);
                    foreach (var p in ps.all)
                        p.velocity = p.velocity + vel;
                }
                else if (heldRb != null)
                {
                    heldRb.velocity = heldRb.velocity + vel;
                }
                LoggerInstance.Msg("Throw!");
            }
            catch (Exception e) { Err("Throw", e); }
        }

        // ---------- collect everything that gets recoloured ----------
        void ScanWorld()
        {
            // lights
            try
            {
                // Lights are recorded with their colour at first sight. The seen set means later
                // scans only add new lights, and grayDirty makes the next grayscale pass include
                // them.
                foreach (var l in UnityEngine.Object.FindObjectsOfType<Light>())
                {
                    if (l == null) continue;
                    if (!seenLights.Add(l.GetInstanceID())) continue;
                    lights.Add(new LightRec { l = l, c = l.color });
                    grayDirty = true;
                }
            }
            catch (Exception e) { Err("ScanLights", e); }

            // Colour properties checked on each material. Only the ones the material actually has
            // are recorded.
            string[] candidates = { "_Color", "_BaseColor", "_TintColor", "_MainColor" };

            try
            {
                // mesh renderers only, skipping our own trail cubes and character
                // bodies (those are recoloured through their skin colour)
                foreach (var r in UnityEngine.Object.FindObjectsOfType<Renderer>())
                {
                    if (r == null) continue;
                    if (!seenRenderers.Add(r.GetInstanceID())) continue;
                    // Only mesh and skinned mesh renderers are recoloured. Trail cubes and
                    // anything under an Actor are left out, because characters are tinted through
                    // their skin colour.
                    if (r.TryCast<MeshRenderer>() == null && r.TryCast<SkinnedMeshRenderer>() == null) continue;
                    if (vfxRoot != null && r.transform.IsChildOf(vfxRoot.transform)) continue;
                    if (r.GetComponentInParent(Il2CppType.Of<Actor>()) != null) continue;

                    // Shared materials are edited, so every renderer using a material changes with
                    // it, and each material is recorded only once through seenMats.
                    Il2CppReferenceArray<Material> ms = r.sharedMaterials;
                    if (ms == null) continue;

                    for (int i = 0; i < ms.Length; i++)
                    {
                        Material m = ms[i];
                        if (m == null) continue;
                        if (!seenMats.Add(m.GetInstanceID())) continue;

                        var ids = new List<int>();
                        var vals = new List<Color>();
                        for (int k = 0; k < candidates.Length; k++)
                        {
                            if (m.HasProperty(candidates[k]))
                            {
                                ids.Add(Shader.PropertyToID(candidates[k]));
                                vals.Add(m.GetColor(candidates[k]));
                            }
                        }
                        bool hasEmis = m.HasProperty("_EmissionColor");
                        // Materials with no known colour property and no emission cannot be
                        // tinted, so they are skipped.
                        if (ids.Count == 0 && !hasEmis) continue;

                        mats.Add(new MatRec
                        {
                            m = m,
                            props = ids.ToArray(),
                            origs = vals.ToArray(),
                            hasEmis = hasEmis,
                            origEmis = hasEmis ? m.GetColor("_EmissionColor") : default(Color),
                            origEmisKw = hasEmis && m.IsKeywordEnabled("_EMISSION"),
                        });
                        grayDirty = true;
                    }
                }
            }
            catch (Exception e) { Err("ScanRenderers", e); }
        }

        // ---------- grayscale ----------
        void CaptureEnv()
        {
            // Called when grayscale starts from zero, and by ResetAll just after a scene load, so
            // the captured values are never already gray.
            origAmb = RenderSettings.ambientLight;
            origSky = RenderSettings.ambientSkyColor;
            origEq = RenderSettings.ambientEquatorColor;
            origGr = RenderSettings.ambientGroundColor;
            origFog = RenderSettings.fogColor;
        }

        void UpdateGrayscale()
        {
            // The smoothstep of the linear fade gives the blend factor for every colour below.
            float g = Smooth(grayFade);

            // At zero the originals are restored once, and lastAppliedG is reset so the next
            // fade-in rewrites everything.
            if (g <= 0.0001f)
            {
                if (grayApplied) { RestoreGray(); grayApplied = false; lastAppliedG = -1; }
                return;
            }
            if (!grayApplied)
            {
                CaptureEnv();
                grayApplied = true;
                grayDirty = true;
            }

            // Light and material writes happen only when g moves by more than 0.0005 or new
            // objects were recorded, which avoids touching every material every frame.
            if (grayDirty || Mathf.Abs(g - lastAppliedG) > 0.0005f)
            {
                grayDirty = false;
                lastAppliedG = g;

                // lights. luminance based, not a hue shift, so colours stay muted
                // instead of going alien.
                for (int i = 0; i < lights.Count; i++)
                {
                    var L = lights[i];
                    if (L.l == null) continue;
                    // Lights go to 40% of their luminance with blue raised by 6%.
                    L.l.color = Color.Lerp(L.c, Gray(L.c, grayLight, 1.06f), g);
                }

                // ambient, with a slight lift on blue so the night reads cool
                Color night = new Color(grayAmbient, grayAmbient, 0.176f, 1f);
                RenderSettings.ambientLight = Color.Lerp(origAmb, night, g);
                RenderSettings.ambientSkyColor = Color.Lerp(origSky, night, g);
                RenderSettings.ambientEquatorColor = Color.Lerp(origEq, night, g);
                RenderSettings.ambientGroundColor = Color.Lerp(origGr, night, g);
                RenderSettings.fogColor = Color.Lerp(origFog, night, g);

                // every captured material, only when the fade state changes
                int emisId = Shader.PropertyToID("_EmissionColor");
                for (int i = 0; i < mats.Count; i++)
                {
                    MatRec M = mats[i];
                    if (M.m == null) continue;
                    for (int k = 0; k < M.props.Length; k++)
                    {
                        Color o = M.origs[k];
                        M.m.SetColor(M.props[k], Color.Lerp(o, Gray(o, grayMat), g));
                    }
                    if (M.hasEmis)
                    {
                        Color o = M.origEmis;
                        // emissive objects keep a little glow so they read as lit in the dark
                        Color glow = Lum(o) > 0.02f ? Gray(o, 1f, 1f)
                            : new Color(emissionLift, emissionLift, emissionLift, 1f);
                        M.m.SetColor(emisId, Color.Lerp(o, glow, g));
                        // Emission is turned on only on materials where it was off originally, and
                        // emisOn records this.
                        if (!M.emisOn && !M.origEmisKw)
                        {
                            M.m.EnableKeyword("_EMISSION");
                            M.emisOn = true;
                        }
                    }
                }
            }

            // other players' skins are captured lazily and refreshed every 0.1s,
            // your own keeps its original colour
            if (Time.unscaledTime >= nextSkin)
            {
                nextSkin = Time.unscaledTime + 0.1f;
                foreach (var a in allActors)
                {
                    if (a == null || a == me || !Usable(a)) continue;
                    try
                    {
                        int id = a.GetInstanceID();
                        SkinRec rec;
                        if (!skins.TryGetValue(id, out rec))
                        {
                            // The first capture happens while grayscale is applied, and the skins
                            // dictionary is cleared on restore, so the next fade-in recaptures
                            // fresh colours.
                            rec = new SkinRec { a = a, o = a.primaryColor };
                            skins[id] = rec;
                        }
                        a.bodyHandeler.SetSkinColor(Color.Lerp(rec.o, Gray(rec.o, grayEnemy), g));
                    }
                    catch (Exception) { }
                }

                if (me != null && Usable(me))
                {
                    // The player's own skin is rewritten each tick, keeping it in the colour it
                    // had at adoption.
                    try { me.bodyHandeler.SetSkinColor(playerOrig); }
                    catch (Exception) { }
                }
            }
        }

        void RestoreGray()
        {
            // Writes back every recorded original. Null checks skip lights and materials destroyed
            // since they were recorded.
            for (int i = 0; i < lights.Count; i++)
                if (lights[i].l != null) lights[i].l.color = lights[i].c;

            RenderSettings.ambientLight = origAmb;
            RenderSettings.ambientSkyColor = origSky;
            RenderSettings.ambientEquatorColor = origEq;
            RenderSettings.ambientGroundColor = origGr;
            RenderSettings.fogColor = origFog;

            int emisId = Shader.PropertyToID("_EmissionColor");
            for (int i = 0; i < mats.Count; i++)
            {
                MatRec M = mats[i];
                if (M.m == null) continue;
                for (int k = 0; k < M.props.Length; k++) M.m.SetColor(M.props[k], M.origs[k]);
                if (M.hasEmis)
                {
                    M.m.SetColor(emisId, M.origEmis);
                    if (M.emisOn) { M.m.DisableKeyword("_EMISSION"); M.emisOn = false; }
                }
            }
            foreach (var kv in skins)
            {
                SkinRec rec = kv.Value;
                if (rec.a == null) continue;
                try { rec.a.bodyHandeler.SetSkinColor(rec.o); }
                catch (Exception) { }
            }
            // Cleared so skins are captured again on the next fade-in.
            skins.Clear();

            if (me != null && Usable(me))
            {
                try { me.bodyHandeler.SetSkinColor(playerOrig); }
                catch (Exception) { }
            }
        }

        // ---------- moody FOV while active ----------
        // reads the real FOV each time we are NOT active, otherwise we would compound
        // toward zero.
        void UpdateFov()
        {
            Camera cam = Camera.main;
            if (cam == null) return;
            float g = Smooth(grayFade);
            // Only when both blends are idle is the camera's FOV read back as the base. While
            // either blend is active, the FOV is derived from that stored base, so it never
            // stacks.
            if (g <= 0.0005f && runBlend <= 0.0005f)
            {
                baseFov = cam.fieldOfView;
                return;
            }
            // Full fade and full run narrow the view by 10 degrees. For example, a base of 60
            // gives 50.
            cam.fieldOfView = baseFov - 6.5f * g - 3.5f * runBlend;   // warp-zone close-up while running
        }

        // ---------- post processing ----------
        // Builds our own global volume on a layer the camera renders, picking the layer
        // of an existing volume if possible. Retries every 3 seconds until it exists.
        void EnsureVolume()
        {
            // Returns at once once built. Failed attempts retry at most every 3 s of real time.
            if (vol != null) return;
            if (Time.unscaledTime < nextVolTry) return;
            nextVolTry = Time.unscaledTime + 3f;
            try
            {
                int layer = -1;
                var found = UnityEngine.Object.FindObjectsOfType<Volume>();
                string dump = "Volume diagnostics: " + found.Length + " existing";
                for (int i = 0; i < found.Length; i++)
                {
                    Volume v = found[i];
                    if (v == null) continue;
                    dump += " | " + v.name + " global=" + v.isGlobal + " prio=" + v.priority +
                        " w=" + v.weight + " layer=" + v.gameObject.layer;
                    // The first existing volume's layer is preferred, since the camera likely
                    // renders it.
                    if (layer < 0) layer = v.gameObject.layer;
                }
                LoggerInstance.Msg(dump);

                Camera cam = Camera.main;
                if (cam != null)
                {
                    UniversalAdditionalCameraData cd = Comp<UniversalAdditionalCameraData>(cam.gameObject);
                    if (cd != null)
                    {
                        int mask = cd.volumeLayerMask.value;
                        LoggerInstance.Msg("Camera data: renderPostProcessing=" +
                            cd.renderPostProcessing + " volumeMask=" + mask);
                        cd.renderPostProcessing = true;   // make sure post is actually on
                        // When no existing volume's layer is in the camera's volume mask, the
                        // lowest set bit is used. For example, a mask of 256 gives layer 8.
                        if (layer < 0 || (mask & (1 << layer)) == 0)
                            for (int b = 0; b < 32; b++)
                                if ((mask & (1 << b)) != 0) { layer = b; break; }
                    }
                    else LoggerInstance.Msg("Camera data: none found");
                }

                GameObject go = new GameObject("FlashVFX_Volume");
                // Persists across scenes, so ResetAll only disables it and it is never rebuilt.
                UnityEngine.Object.DontDestroyOnLoad(go);
                go.layer = layer >= 0 ? layer : 0;
                Volume v2 = AddComp<Volume>(go);
                v2.isGlobal = true;
                // High priority and weight 0: it overrides other volumes but stays invisible until
                // UpdateVolume raises the weight.
                v2.priority = 1000f;
                v2.weight = 0f;

                VolumeProfile prof = UnityEngine.ScriptableObject.CreateInstance(Il2CppType.Of<VolumeProfile>()).TryCast<VolumeProfile>();
                UnityEngine.Object.DontDestroyOnLoad(prof);

                chroma = prof.Add(Il2CppType.Of<ChromaticAberration>(), true).TryCast<ChromaticAberration>();
                chroma.intensity.overrideState = true;
                chroma.intensity.value = 0f;

                bloom = prof.Add(Il2CppType.Of<Bloom>(), true).TryCast<Bloom>();
                bloom.intensity.overrideState = true;
                bloom.intensity.value = 0.8f;           // starting level, UpdateVolume drives it
                bloom.threshold.overrideState = true;
                bloom.threshold.value = 1.5f;
                // just enough spread for a light halo around lit sources
                bloom.scatter.overrideState = true;
                bloom.scatter.value = 0.6f;
                bloom.tint.overrideState = true;
                bloom.tint.value = new Color(1f, 0.9f, 0.6f, 1f);

                // Lens distortion has its own try block. If it fails, lens stays null and chroma
                // and bloom still work.
                try
                {
                    lens = prof.Add(Il2CppType.Of<LensDistortion>(), true).TryCast<LensDistortion>();
                    lens.intensity.overrideState = true;
                    lens.intensity.value = 0f;
                    lens.xMultiplier.overrideState = true;
                    lens.xMultiplier.value = 1f;
                    lens.yMultiplier.overrideState = true;
                    lens.yMultiplier.value = 1f;
                    lens.center.overrideState = true;
                    lens.center.value = new Vector2(0.5f, 0.5f);
                    lens.scale.overrideState = true;
                    lens.scale.value = 1f;
                    LoggerInstance.Msg("Warp (lens distortion) created.");
                }
                catch (Exception we)
                {
                    lens = null;
                    LoggerInstance.Warning("Warp setup failed: " + we.Message);
                }

                v2.sharedProfile = prof;
                ((Behaviour)v2).enabled = false;
                vol = v2;
                profile = prof;
            }
            catch (Exception e)
            {
                LoggerInstance.Error("Volume setup failed: " + e.Message);
            }
        }

        // 0 when another player is within warpNearRadius, 1 at warpFarRadius or when
        // nobody else is around
        void UpdateWarpBlend(float udt)
        {
            // The local `me` here is the player's hips position, and `this.me` is the player
            // actor, which is skipped when measuring.
            float nearest = 1e9f;
            if (P != null && P.hips != null)
            {
                Vector3 me = P.hips.position;
                foreach (var a in allActors)
                {
                    if (a == null || a == this.me || !Usable(a)) continue;
                    Rigidbody rb = RB(a.bodyHandeler.Hips);
                    if (rb == null) continue;
                    float d = Vector3.Distance(me, rb.position);
                    if (d < nearest) nearest = d;
                }
            }

            // No other players gives full warp. Otherwise the warp scales linearly. For example, a
            // nearest distance of 6.5 gives (6.5 - 4) / 5 = 0.5.
            float target = (nearest > 1e8f) ? 1f
                : Mathf.Clamp01((nearest - warpNearRadius) / (warpFarRadius - warpNearRadius));
            // Moves at most 0.5 per real second toward the target, so warp changes take about 2 s.
            warpBlend = Mathf.MoveTowards(warpBlend, target, warpFadeSpeed * udt);
        }

        void UpdateVolume()
        {
            if (vol == null) return;
            float g = Smooth(grayFade);

            bool wantOn = g > 0.001f;
            // The enabled flag is only written when it changes, and the effect values below are
            // skipped while off.
            if (((Behaviour)vol).enabled != wantOn) ((Behaviour)vol).enabled = wantOn;
            if (!wantOn) return;

            vol.weight = g;

            // chromatic fringe flickers a little while running
            float t = Time.unscaledTime;
            if (chroma != null)
            {
                // Varies by ±15% at 30 rad/s, scaled by runBlend, and is clamped to 1. At full run
                // that sits at the cap for the upper half of the wobble.
                chroma.intensity.value = Mathf.Clamp01(Mathf.Lerp(chromaBase, chromaRun, runBlend)
                    * (1f + 0.15f * Mathf.Sin(t * 30f) * runBlend));
            }
            if (bloom != null)
            {
                bloom.intensity.value = Mathf.Lerp(bloomBase, bloomRun, runBlend);
            }

            // lens distortion wobbles the whole rendered image, scaled by warpBlend
            if (lens != null)
            {
                float w = Mathf.Clamp01(warpBlend * warpStrength);
                // Two sine waves give intensity within ±0.4 at full warp. The multipliers swing
                // between 0.7 and 1.0, the centre drifts by up to 0.05, and the scale stays within
                // 0.95..1.0.
                lens.intensity.value = (0.28f * Mathf.Sin(t * 1.5f) + 0.12f * Mathf.Sin(t * 3.7f)) * w;
                lens.xMultiplier.value = Mathf.Lerp(1f, 0.85f + 0.15f * Mathf.Sin(t * 1.1f), w);
                lens.yMultiplier.value = Mathf.Lerp(1f, 0.85f + 0.15f * Mathf.Cos(t * 0.9f), w);
                lens.center.value = new Vector2(0.5f + 0.05f * Mathf.Sin(t * 0.7f) * w,
                                                0.5f + 0.05f * Mathf.Cos(t * 0.6f) * w);
                lens.scale.value = 1f - 0.05f * w * (0.5f + 0.5f * Mathf.Sin(t * 0.8f));
            }
        }

        // ---------- limb trails ----------
        Material MakeMat(Shader sh, Color c)
        {
            Material m = new Material(sh);
            m.color = c;
            // A queue of 3500 lies in Unity's transparent range, so the cubes draw after opaque
            // geometry.
            m.renderQueue = 3500;   // transparent queue, drawn late
            return m;
        }

        GameObject MakeCube(Material mat, out Renderer rend)
        {
            GameObject go = GameObject.CreatePrimitive(PrimitiveType.Cube);
            var col = go.GetComponent(Il2CppType.Of<Collider>());
            // The primitive's collider is removed so trail cubes never block the player's ground
            // and wall raycasts or hit the ragdoll.
            if (col != null) UnityEngine.Object.Destroy(col);
            go.transform.SetParent(vfxRoot.transform, false);
            rend = Comp<Renderer>(go);
            rend.sharedMaterial = mat;
            rend.shadowCastingMode = ShadowCastingMode.Off;
            rend.receiveShadows = false;
            return go;
        }

        // one trail set per tracked body part. Each holds a ring of recent world positions
        // and 7 thin tapered segments joining them, so the trail actually follows the
        // limb instead of sitting at its last snapshot.
        void BuildVfx()
        {
            // Builds once. After that, vfxRoot being non-null makes every later call return at
            // once. Trails are skipped if no shader from the list is found.
            if (!useTrails || vfxRoot != null) return;
            try
            {
                Shader sh = null;
                string[] tryNames = { "Sprites/Default", "Unlit/Color", "UI/Default" };
                for (int i = 0; i < tryNames.Length; i++)
                {
                    sh = Shader.Find(tryNames[i]);
                    if (sh != null) break;
                }
                if (sh == null) { LoggerInstance.Warning("No unlit shader found, trails disabled."); return; }

                vfxRoot = new GameObject("FlashVFX_Root");
                UnityEngine.Object.DontDestroyOnLoad(vfxRoot);
                // Created inactive. UpdateVfx activates it only while running.
                vfxRoot.SetActive(false);

                // 7 cube layers from a hot core out to a soft warm halo, newest
                // (index 0) is the brightest.
                for (int i = 0; i < 7; i++)
                {
                    // Segment alpha falls from 1 for the newest to 0.15 for the oldest. For
                    // example, index 3 gives 0.575, and halo alpha is 35% of that.
                    float t = Mathf.Lerp(1f, 0.15f, i / 6f);
                    coreMats[i] = MakeMat(sh, new Color(4f, 3.4f, 1.4f, t));  // over brightness 1, bloom threshold catches it
                    haloMats[i] = MakeMat(sh, new Color(1.6f, 0.9f, 0.15f, t * 0.35f));
                }

                trails.Clear();
                // Six trails of seven segments, each with a core and a halo cube, make 84 cubes.
                // All start hidden until UpdateVfx places them.
                for (int k = 0; k < 6; k++)
                {
                    Trail tr = new Trail();
                    for (int i = 0; i < 7; i++)
                    {
                        Seg s = new Seg();
                        Renderer cr;
                        s.core = MakeCube(coreMats[i], out cr);
                        s.cr = cr;
                        Renderer hr;
                        s.halo = MakeCube(haloMats[i], out hr);
                        s.hr = hr;
                        cr.enabled = false;
                        hr.enabled = false;
                        tr.segs[i] = s;
                    }
                    trails.Add(tr);
                }
            }
            catch (Exception e)
            {
                LoggerInstance.Error("BuildVfx failed: " + e.Message);
                vfxRoot = null;
            }
        }

        void UpdateVfx(float udt)
        {
            // Trails show only while the mode is on and the run blend is above 0.05. Hiding them
            // also clears histInit, so the next showing starts fresh.
            bool on = useTrails && active && runBlend > 0.05f && me != null && vfxRoot != null;
            if (!on)
            {
                if (vfxShown && vfxRoot != null) vfxRoot.SetActive(false);
                vfxShown = false;
                histInit = false;
                return;
            }
            if (!vfxShown) { vfxRoot.SetActive(true); vfxShown = true; }

            bool shift = false;
            trailTimer += udt;
            // The history shifts at most once per 0.016 real seconds. The timer resets to zero, so
            // leftover time is dropped.
            if (trailTimer >= 0.016f)   // ~60Hz world snapshots for the trail
            {
                trailTimer = 0f;
                shift = true;
            }

            for (int k = 0; k < trails.Count; k++)
            {
                Trail tr = trails[k];
                // Unbound trails, for example after a scene reset, hide all their segments.
                if (tr.rb == null)
                {
                    for (int i = 0; i < 7; i++)
                    {
                        tr.segs[i].cr.enabled = false;
                        tr.segs[i].hr.enabled = false;
                    }
                    continue;
                }

                Vector3 cur = tr.rb.position;
                if (!histInit)
                {
                    // On first use every slot is the current position, so all segments are shorter
                    // than 1 cm and start hidden.
                    for (int i = 0; i < 8; i++) tr.hist[i] = cur;
                }
                else
                {
                    // push history back at the snapshot rate, the head always follows the part
                    if (shift)
                    {
                        for (int i = 7; i >= 1; i--) tr.hist[i] = tr.hist[i - 1];
                    }
                    // The head always tracks the part, even between shifts, so the newest segment
                    // stretches from the last snapshot to the limb.
                    tr.hist[0] = cur;
                }

                for (int i = 0; i < 7; i++)
                {
                    Seg s = tr.segs[i];
                    Vector3 a = tr.hist[i];
                    Vector3 b = tr.hist[i + 1];
                    Vector3 d = a - b;
                    float len = d.magnitude;
                    // Segments shorter than 1 cm are hidden, because LookRotation needs a nonzero
                    // direction and very short segments would show as dots.
                    if (len < 0.01f)
                    {
                        s.cr.enabled = false;
                        s.hr.enabled = false;
                        continue;
                    }
                    // Thickness tapers from 0.07 for the newest segment to 0.021 for the oldest.
                    float cThk = Mathf.Lerp(trailThickness, trailThickness * 0.3f, i / 6f);
                    Vector3 mid = (a + b) * 0.5f;
                    Quaternion rot = Quaternion.LookRotation(d / len);
                    s.core.transform.position = mid;
                    s.core.transform.rotation = rot;
                    // The cube's z axis runs along the segment. Adding the thickness to the length
                    // makes neighbouring segments overlap at their joints.
                    s.core.transform.localScale = new Vector3(cThk, cThk, len + cThk);
                    s.halo.transform.position = mid;
                    s.halo.transform.rotation = rot;
                    s.halo.transform.localScale = new Vector3(cThk * haloScale, cThk * haloScale, len + cThk * haloScale);
                    s.cr.enabled = true;
                    s.hr.enabled = true;
                }
            }
            // Set after the first full pass, so shifting starts on the next frame.
            histInit = true;
        }

        // ---------- data ----------
        class Parts
        {
            /// <summary>
            /// Null when the actor's body handler has no such part.
            /// </summary>
            public Rigidbody ball;
            public Rigidbody hips;
            public Rigidbody waist;
            public Rigidbody stomach;
            public Rigidbody chest;
            public Rigidbody head;
            public Rigidbody lArm;
            public Rigidbody lFore;
            public Rigidbody lHand;
            public Rigidbody rArm;
            public Rigidbody rFore;
            public Rigidbody rHand;
            public Rigidbody lThigh;
            public Rigidbody lLeg;
            public Rigidbody lFoot;
            public Rigidbody rThigh;
            public Rigidbody rLeg;
            public Rigidbody rFoot;
            /// <summary>
            /// Every non-null part, in BuildParts order. Most per-body velocity loops use this
            /// list.
            /// </summary>
            public List<Rigidbody> all = new List<Rigidbody>();
        }

        /// <summary>
        /// A light and its colour when first seen.
        /// </summary>
        class LightRec
        {
            public Light l;
            public Color c;
        }

        /// <summary>
        /// props and origs are parallel arrays of shader property IDs and their original colours.
        /// emisOn means the _EMISSION keyword was turned on by this code.
        /// </summary>
        class MatRec
        {
            public Material m;
            public int[] props;
            public Color[] origs;
            public bool hasEmis;
            public Color origEmis;
            public bool origEmisKw;
            public bool emisOn;
        }

        /// <summary>
        /// An actor and its skin colour at capture, used to restore it after grayscale.
        /// </summary>
        class SkinRec
        {
            public Actor a;
            public Color o;
        }

        /// <summary>
        /// One trail segment: a thin core cube and a larger halo cube, with their renderers kept
        /// for cheap enabling and disabling.
        /// </summary>
        class Seg
        {
            public GameObject core;
            public GameObject halo;
            public Renderer cr;
            public Renderer hr;
        }

        class Trail
        {
            public Rigidbody rb;
            /// <summary>
            /// hist holds 8 positions, newest first, and segment i joins hist[i] to hist[i+1], so 7
            /// segments span the history.
            /// </summary>
            public Vector3[] hist = new Vector3[8];
            public Seg[] segs = new Seg[7];
        }
    }
}
