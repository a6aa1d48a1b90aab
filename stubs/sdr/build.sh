#!/bin/sh
# Builds the SDR stand-ins (see each .c file's top) into stubs/sdr/bin; PridaVo's project copies them
# beside PridaVo.exe, where Mono finds libairspyhf.so and libsdrplay_api.so for its DllImports.
set -e
cd "$(dirname "$0")"
mkdir -p bin
cc -shared -fPIC -O2 -o bin/libairspyhf.so airspyhf.c -lpthread -lm
cc -shared -fPIC -O2 -o bin/libsdrplay_api.so sdrplay_api.c -lpthread -lm
cc -shared -fPIC -O2 -o bin/ExtIO_Stub.dll extio_stub.c -lpthread -lm
