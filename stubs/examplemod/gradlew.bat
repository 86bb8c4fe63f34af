#!/bin/sh
# Stand-in for the mod's Gradle wrapper: "build" compiles src/main/java with javac and packs the
# classes and src/main/resources (not src/main/java/assets) into
# build/libs/<archivesBaseName>-<version>.jar with the JDK's jar tool.
set -e
[ "$1" = build ] || exit 1
cd "$(dirname "$0")"
version=$(sed -n 's/^version *= *"\(.*\)"/\1/p' build.gradle)
name=$(sed -n 's/^archivesBaseName *= *"\(.*\)"/\1/p' build.gradle)
rm -rf build/classes
mkdir -p build/classes build/libs
javac -d build/classes $(find src/main/java -name '*.java')
jar cf "build/libs/$name-$version.jar" -C build/classes . -C src/main/resources .
