#!/usr/bin/env bash
# Stands in for the web site that serves the exam media (the "website" setting in [_sys].[Settings] of
# [online-dorterex]; pictures and videos are read from it by their stored paths): Python's plain static file server
# (python3 -m http.server) on 127.0.0.1, serving var/www. Makes the demo media that the rows of sql/rows.sql name
# (media/...) with ffmpeg when they are missing. Running it again leaves a running server running; "start.sh stop"
# stops it.
# Needs Debian's python3 and ffmpeg. Environment: WEBSITE_PORT (8080), BRIRARO_VAR (<repo>/var),
# BRIRARO_WWW (<var>/www, the folder an FTP upload has to reach for its files to be shown).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
var=${BRIRARO_VAR:-$root/var}
www=${BRIRARO_WWW:-$var/www} run=$var/run log=$var/log
port=${WEBSITE_PORT:-8080}
pid=$run/website.pid
mkdir -p "$www/media" "$run" "$log"

alive() { [ -f "$pid" ] && kill -0 "$(cat "$pid")" 2>/dev/null; }
fail() { echo "start.sh: $1" >&2; [ -n "${2:-}" ] && tail -n 30 "$2" >&2; exit 1; }

if [ "${1:-}" = stop ]; then
    alive && kill "$(cat "$pid")"
    rm -f "$pid"
    exit 0
fi

python=python3
[ -x /usr/bin/python3 ] && python=/usr/bin/python3
for t in "$python" ffmpeg; do command -v "$t" >/dev/null || fail "$t is missing (apt-get install python3 ffmpeg)"; done

# the demo media: stills of ffmpeg's test patterns, a short test video and a still of it; the stills carry an alpha
# channel like the pictures the program uploads (Mono's libgdiplus leaves 24-bit PNGs undrawn in a PictureBox that is
# not larger than the picture)
still() {
    [ -f "$www/media/$1" ] || ffmpeg -nostdin -loglevel error -f lavfi -i "$2" -frames:v 1 -pix_fmt rgba -y "$www/media/$1" >>"$log/website.log" 2>&1 \
        || fail "making media/$1 failed" "$log/website.log"
}
still 1_Exam.png testsrc=size=800x600
still 1_Exam_original.png testsrc=size=1024x768
still 1_Exam_thumbnail.png testsrc=size=160x120
still 2_Question.png smptebars=size=800x600
still 2_Question_original.png smptebars=size=1024x768
still 2_Question_thumbnail.png smptebars=size=160x120
if [ ! -f "$www/media/1_Exam.mp4" ]; then
    ffmpeg -nostdin -loglevel error -f lavfi -i testsrc2=size=320x240:rate=10:duration=3 -c:v mpeg4 -movflags +faststart -y "$www/media/1_Exam.mp4" \
        >>"$log/website.log" 2>&1 || fail "making media/1_Exam.mp4 failed" "$log/website.log"
fi
still 1_Exam_videothumbnail.png "movie=$www/media/1_Exam.mp4,scale=160:120"

if ! alive; then
    (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && fail "port $port on 127.0.0.1 is taken (WEBSITE_PORT)"
    setsid "$python" -m http.server "$port" --bind 127.0.0.1 --directory "$www" </dev/null >>"$log/website.log" 2>&1 &
    echo $! >"$pid"
    for _ in $(seq 40); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.25; done
    alive && (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null || fail "the web server did not start" "$log/website.log"
fi
echo "Web site stand-in on http://127.0.0.1:$port/ ($www)"
