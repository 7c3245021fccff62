@echo off
cd /d "%~dp0"
Win7DSFilterTweaker_6_3.exe /mjpegx86=ffdshow /mjpegx64=ffdshow
